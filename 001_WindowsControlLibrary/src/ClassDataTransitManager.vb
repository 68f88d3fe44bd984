' Keeps routing tables that map terminal ids (tids) to forwarding channels loaded from the
' dataTransit table. It holds TCP connections to each channel's ip and port and forwards byte
' payloads to the connection bound to a tid; the rest of the file reads and writes dataTransit
' rows through SQL. Init reads every enabled row, rebuilds ipPortHash, DataTransitHash and the tid
' set, and opens one client per TCP channel. A tid gains a socket in tidSocketHash only when its
' channel's CONNECTED event arrives. SendData writes to that socket or puts the payload on
' sendQueqe, which sendTimer drains one item per tick once a connection has come up. With the sync
' timer enabled, ClassExcuteOnHours events rerun Init with the stored connection string, and the
' send queue can be saved to and restored from sendQueue.mem.
Imports NetLibrary
Imports System.Data.SqlClient
Imports CommonDll


Public Class ClassDataTransitManager
    Implements InterfaceSqlCommon(Of ClassDataTransit)
    ''' <summary>
    ''' Looks up the channel record the last Init routed a tid to. A tid not in the table gives
    ''' Nothing, because the Hashtable indexer returns Nothing for a missing key. Tids added only by
    ''' InitSingleServerAllVehicle are never in this table.
    ''' </summary>
    Public Function GetDataTransit(tid As String) As ClassDataTransit
        If DataTransitHash Is Nothing Then
            Return Nothing
        End If
        Return DataTransitHash(tid)
    End Function
    ''' <summary>
    ''' Maps each tid to the first loaded channel that lists it; later channels listing the same tid
    ''' do not replace that entry. Init replaces the whole table on each load.
    ''' </summary>
    Private DataTransitHash As Hashtable = Hashtable.Synchronized(New Hashtable())
    '以ip端口为key的hash,包含转发tid集合的ClassDataTransit
    Private ipPortHash As Hashtable = Hashtable.Synchronized(New Hashtable())
    '以tid为key，包含socket连接
    Private tidSocketHash As Hashtable = Hashtable.Synchronized(New Hashtable())
    '转发tid的集合
    Private transitTidList As New SortedSet(Of String)
    ' The TCP clients opened by the last Init, closed when a reload replaces them.
    Private talkList As New List(Of ClassTcpClientAsync)
    ''' <summary>
    ''' Both values are handed to ClassExcuteOnHours when the sync timer is created. timeList
    ''' already exists here because its field initializer runs before this body.
    ''' </summary>
    Public Sub New()
        timeList.Add(11)
        timeList.Add(15)
    End Sub
    ''' <summary>
    ''' Writes the whole pending queue to queueHashFile with FileMode.Create, so an earlier file is
    ''' overwritten rather than appended to.
    ''' </summary>
    Public Sub SaveSendQueue()
        ModuleMem.SaveMemFileFromQueue(queueHashFile, sendQueqe, "SaveSendQueue", IO.FileMode.Create)
    End Sub
    ''' <summary>
    ''' Replaces the in-memory queue only when the file could be read into a queue; otherwise the
    ''' current queue is kept and a failure line is logged. Restored items go out only after a
    ''' CONNECTED event has started sendTimer.
    ''' </summary>
    Public Sub ReadSendQueue()
        Dim q = ModuleMem.ReadMemFile2QueueKeyValueByte(queueHashFile)
        If q IsNot Nothing Then
            sendQueqe = q
            ClassMyLog.WriteEntry("读取缓存成功")
        Else
            ClassMyLog.WriteEntry("读取缓存失败")
        End If
    End Sub
    ''' <summary>
    ''' Created at most once, by whichever Init overload first runs with isEnableSyncTimer True.
    ''' Later calls reuse it, and passing False never removes an existing timer.
    ''' </summary>
    Private WithEvents syncTimer As ClassExcuteOnHours
    ''' <summary>
    ''' The connection string last given to an Init overload or InitSingleServerAllVehicle; the
    ''' timed reload reuses it.
    ''' </summary>
    Private _DbStr As String
    ''' <summary>
    ''' Reloads the channel list. Init closes the earlier clients and replaces the routing
    ''' tables, so tids bind to sockets again only as CONNECTED events arrive.
    ''' </summary>
    Private Sub syncTimer_TimeArrial(o As Object, tag As Object) Handles syncTimer.TimeArrial
        Init(_DbStr, True)
    End Sub
    '初始化 从数据库中获取信息
    Public Sub Init(dbStr As String, isEnableSyncTimer As Boolean)
        _DbStr = dbStr
        Try
            ' Opens a connection just for this load and disposes it afterwards. A failure to
            ' connect or open is logged, and the routing tables stay as they were.
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Init(sqlCon, dbStr, isEnableSyncTimer)
            End Using
            If isEnableSyncTimer AndAlso syncTimer Is Nothing Then
                syncTimer = New ClassExcuteOnHours(timeList, Nothing)
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Init")
        End Try
    End Sub
    ''' <summary>
    ''' SaveSendQueue and ReadSendQueue both use this path, under the program's base directory.
    ''' </summary>
    Dim queueHashFile As String = AppDomain.CurrentDomain.BaseDirectory + "\sendQueue.mem"
    Dim timeList As New List(Of Integer)
    ''' <summary>
    ''' Once started, it fires every 1000 ms. Each tick moves at most one queued item, so a backlog
    ''' of N items takes about N seconds to drain.
    ''' </summary>
    Private WithEvents sendTimer As New Timers.Timer(1000)
    ''' <summary>
    ''' Pending (tid, payload) pairs. sendTimer_Elapsed and SendData touch it only under
    ''' sendQueueLock.
    ''' </summary>
    Public sendQueqe As New Queue(Of KeyValuePair(Of String, Byte()))
    Private ReadOnly sendQueueLock As New Object
    ''' <summary>
    ''' Works on a connection the caller has already opened and leaves closing it to the caller.
    ''' </summary>
    Public Sub Init(sqlCon As IDbConnection, dbStr As String, isEnableSyncTimer As Boolean)
        If isEnableSyncTimer AndAlso syncTimer Is Nothing Then
            syncTimer = New ClassExcuteOnHours(timeList, Nothing)
        End If

        _DbStr = dbStr
        Try
            ' An empty name with centersn -1 makes GetListByUserNameLike select every dataTransit
            ' row. Nothing comes back only when that query or its reading failed, and then no
            ' state is changed.
            Dim l = GetListByUserNameLike(sqlCon, "", -1)
            If l Is Nothing Then Exit Sub
            ' The three hashtables are replaced only after the query has returned a list, so a
            ' failed query leaves the previous routing in place. transitTidList is rebuilt
            ' from the loaded channels and replaced once they have all been read. The clients
            ' of the previous load are closed, as each enabled channel opens a new one below.
            Dim newTidList As New SortedSet(Of String)
            For Each oldTalk In talkList
                ' The handler is detached before closing, so state events the old client raises
                ' while or after closing no longer reach TcpClientConnectedState.
                RemoveHandler oldTalk.ConnectedState, AddressOf TcpClientConnectedState
                oldTalk.CloseConnect(False)
            Next
            talkList.Clear()
            ' Between this swap and the CONNECTED events of the new clients, tidSocketHash is
            ' empty. During that gap SendData re-queues data for every tid still in the old
            ' transitTidList.
            DataTransitHash = Hashtable.Synchronized(New Hashtable())
            tidSocketHash = Hashtable.Synchronized(New Hashtable())
            ipPortHash = Hashtable.Synchronized(New Hashtable())
            l = (From dt In l Where dt.isEnable = True).ToList  '只处理已启用的通道
            Dim sep() As String = {","}
            For Each dt In l
                ' Channels with an empty tidList string or port 0 are skipped without a log line;
                ' they get no table entries and no client.
                If dt.tidList.Length > 0 And dt.port <> 0 Then
                    Try
                        With dt
                            Select Case dt.protocolType
                                ' UDP channels get routing entries but no client, so no CONNECTED
                                ' event binds their tids in tidSocketHash.
                                Case EnumDataTransitProtocolType.海康EHomeGpsUdp
                                    'udp不需要建立连接，所以判定重复目前与tcp不一致
                                    Dim tl = (From s In .tidList.Split(sep, StringSplitOptions.RemoveEmptyEntries) Select s).ToList
                                    ' Example: tidList "A,,B" gives A and B, because empty entries
                                    ' are dropped. Pieces are not trimmed, so "A, B" gives A and "
                                    ' B".
                                    If tl.Count > 0 Then
                                        Dim v = New KeyValuePair(Of String, Integer)(.ip, .port)
                                        ' The first channel for an ip and port owns the key. A
                                        ' later channel with the same pair is not stored, and its
                                        ' tidListArr is not set here.
                                        If Not ipPortHash.ContainsKey(v) Then
                                            .tidListArr = tl
                                            ipPortHash.Add(v, dt)
                                        End If
                                        For Each t In tl
                                            If Not newTidList.Contains(t) Then
                                                newTidList.Add(t)
                                            End If
                                            ' A tid listed by two channels stays routed to the one
                                            ' loaded first.
                                            If Not DataTransitHash.ContainsKey(t) Then
                                                DataTransitHash.Add(t, dt)
                                            End If
                                        Next
                                    End If
                                    ClassMyLog.WriteEntry(String.Format("同步数据转发完成,userName:{0},ip:{1},port:{2},tidList:{3}", dt.userName, dt.ip, dt.port, dt.tidListArr.Count))
                                Case Else
                                    Dim tl = (From s In .tidList.Split(sep, StringSplitOptions.RemoveEmptyEntries) Select s).ToList
                                    If tl.Count > 0 Then

                                        Dim talk As New ClassTcpClientAsync(5)
                                        ' On a fresh client RemoveHandler has nothing to remove;
                                        ' the pair leaves exactly one ConnectedState subscription.
                                        RemoveHandler talk.ConnectedState, AddressOf TcpClientConnectedState
                                        AddHandler talk.ConnectedState, AddressOf TcpClientConnectedState
                                        ' Recorded so the next Init can detach and close this
                                        ' client.
                                        talkList.Add(talk)
                                        Dim v = New KeyValuePair(Of String, Integer)(.ip, .port)
                                        ' A second TCP channel with the same ip and port still
                                        ' opens its own client, but events from either client are
                                        ' resolved through the channel stored first.
                                        If Not ipPortHash.ContainsKey(v) Then
                                            .tidListArr = tl
                                            ipPortHash.Add(v, dt)
                                        End If
                                        ' The CONNECTED handler finds this channel by the ip
                                        ' and port key stored in ipPortHash above.
                                        talk.Connect(.ip, .port, True)
                                        For Each t In tl
                                            If Not newTidList.Contains(t) Then
                                                newTidList.Add(t)
                                            End If
                                            If Not DataTransitHash.ContainsKey(t) Then
                                                DataTransitHash.Add(t, dt)
                                            End If
                                        Next
                                    End If
                                    ClassMyLog.WriteEntry(String.Format("同步数据转发完成,userName:{0},ip:{1},port:{2},tidList:{3}", dt.userName, dt.ip, dt.port, dt.tidListArr.Count))
                            End Select

                        End With
                    Catch ex As Exception
                        ' A failure on one channel is logged, and the loop goes on with the next
                        ' channel.
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Init1")
                    End Try
                End If
            Next
            ' Assigned only after the loop, so SendData keeps filtering on the previous tid set
            ' until every channel has been processed.
            transitTidList = newTidList

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Init")
        End Try

    End Sub
    '强制以该方式工作
    Public Sub InitSingleServerAllVehicle(sqlCon As IDbConnection, dbStr As String, ip As String, port As Integer)
        ' Routes every vehicle's TerminalID through one TCP server at ip and port, without reading
        ' the dataTransit table.
        _DbStr = dbStr
        Try
            Dim vm As New ClassVehicleInfoManager
            Dim viL = vm.GetVehicleInfoFromDBByTidLike(sqlCon, "", False, -1)
            ' An empty or failed vehicle query leaves all state untouched.
            If viL Is Nothing OrElse viL.Count = 0 Then Exit Sub
            Dim tl = (From vi In viL Select vi.TerminalID).ToList
            ' This client is not added to talkList, so a later Init neither detaches nor closes
            ' it.
            Dim talk As New ClassTcpClientAsync(5)
            RemoveHandler talk.ConnectedState, AddressOf TcpClientConnectedState
            AddHandler talk.ConnectedState, AddressOf TcpClientConnectedState
            Dim v = New KeyValuePair(Of String, Integer)(ip, port)
            If Not ipPortHash.ContainsKey(v) Then
                '缺少一个代表该通道的DataTransitClass数据
                Dim dt = New ClassDataTransit
                dt.tidListArr = tl
                dt.ip = ip
                dt.port = port
                dt.isEnable = True
                ' The synthetic channel carries sn -1 and uses the ip as its userName, so log
                ' lines for this connection show the ip as the user name. It is stored only in
                ' ipPortHash, so GetDataTransit knows none of these tids.
                dt.sn = -1
                dt.userName = ip
                dt.tidList = String.Join(",", tl)
                ipPortHash.Add(v, dt)
            End If
            talk.Connect(ip, port, True)
            ' Tids are merged into the current set rather than replacing it, so tids from an
            ' earlier Init can still be forwarded.
            For Each t In tl
                If Not transitTidList.Contains(t) Then
                    transitTidList.Add(t)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ InitSingleServerAllVehicle")
        End Try

    End Sub
    ''' <summary>
    ''' Exceptions are logged here and not passed back to the client that raised the event.
    ''' </summary>
    Private Sub TcpClientConnectedState(sender As Object, cs As TcpClientConnState)
        Try
            Dim talk = CType(sender, ClassTcpClientAsync)
            Select Case cs.SocketConnState
                Case EnumConnectState.CONNECTED
                    '连接建立 
                    '缓存socket
                    Dim ip = cs.Itcp.RemoteIp
                    Dim port = cs.Itcp.RemotePort
                    ' The key is built from the connection's remote ip and port. It finds a
                    ' channel only if these equal the ip string and port stored from the channel
                    ' record.
                    Dim k = New KeyValuePair(Of String, Integer)(ip, port)
                    '打印连接信息
                    Dim v As ClassDataTransit = ipPortHash(k)
                    If v IsNot Nothing Then
                        ClassMyLog.WriteEntry(String.Format("已连接,ip:{0},port:{1},userName:{2}", ip, port, v.userName))
                        '替换tid连接
                        Dim ts = v.tidListArr
                        If ts IsNot Nothing AndAlso ts.Count > 0 Then
                            ' Each tid of the channel is pointed at the new connection, replacing
                            ' any socket from an earlier one, so re-queued data goes out over the
                            ' reconnected socket.
                            For Each t In ts
                                Dim tcp As TITCP = tidSocketHash(t)
                                If tcp IsNot Nothing Then
                                    tidSocketHash(t) = cs.Itcp
                                Else
                                    tidSocketHash.Add(t, cs.Itcp)
                                End If
                            Next
                        End If
                    End If
                    ' Starting the timer here is what resumes draining after sendTimer_Elapsed has
                    ' stopped it on an empty queue.
                    sendTimer.Start()
                ' This case only logs. tidSocketHash keeps the dropped connection, so SendData
                ' sees Connected False for its tids and re-queues until a CONNECTED event replaces
                ' it.
                Case EnumConnectState.DISCONENCTED
                    '已经断开
                    If cs.Itcp IsNot Nothing Then
                        Dim ip = cs.Itcp.RemoteIp
                        Dim port = cs.Itcp.RemotePort
                        Dim k = New KeyValuePair(Of String, Integer)(ip, port)

                        Dim v As ClassDataTransit = ipPortHash(k)
                        If v IsNot Nothing Then
                            ClassMyLog.WriteEntry(String.Format("连接已断开,ip:{0},port:{1},userName:{2}", ip, port, v.userName))
                        Else
                            ClassMyLog.WriteEntry(String.Format("连接已断开,ip:{0},port:{1}", ip, port))
                        End If
                    End If
                Case EnumConnectState.CONNECTTING
                    '正在连接

                    If talk IsNot Nothing Then
                        ' The key comes from the client's connecting target, not from cs.Itcp as
                        ' in the other two cases.
                        Dim ip = talk.ConnectingIp
                        Dim port = talk.ConnectingPort

                        Dim k = New KeyValuePair(Of String, Integer)(ip, port)
                        Dim v As ClassDataTransit = ipPortHash(k)
                        If v IsNot Nothing Then
                            ClassMyLog.WriteEntry(String.Format("正在连接,ip:{0},port:{1},userName:{2}", ip, port, v.userName))
                        Else
                            ClassMyLog.WriteEntry(String.Format("正在连接,ip:{0},port:{1}", ip, port))
                        End If

                    End If
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ TcpClientConnectedState")
        End Try
    End Sub

    ''' <summary>
    ''' Each tick sends the oldest item, or stops the timer when the queue is empty.
    ''' </summary>
    Private Sub sendTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles sendTimer.Elapsed
        Try
            SyncLock sendQueueLock
                If sendQueqe.Count > 0 Then
                    Dim kvp = sendQueqe.Dequeue
                    ' SendData may re-enqueue under this same lock. SyncLock is re-entrant on one
                    ' thread, so the nested acquisition does not block. An item whose socket is
                    ' still down moves to the back of the queue.
                    SendData(kvp.Key, kvp.Value)
                Else
                    sendTimer.Stop()
                End If
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ sendTimer_Elapsed")
        End Try

    End Sub

    ''' <summary>
    ''' Payloads for tids outside transitTidList are dropped with no log line and no queuing.
    ''' </summary>
    Public Sub SendData(tid As String, smStr() As Byte)

        Try
            If transitTidList.Contains(tid) Then
                Dim tcp As TITCP = tidSocketHash(tid)
                If tcp IsNot Nothing Then
                    '替换成功，向tcp发送数据
                    If tcp.Connected Then
                        tcp.Send(smStr)
                    Else
                        ClassMyLog.WriteEntry(String.Format("{0}未发送1", tid))
                        '重新加入序列
                        SyncLock sendQueueLock
                            ' The queue is capped: above 100000 items the oldest is discarded
                            ' before enqueuing. Trace: at 100001 items one is removed and this one
                            ' added, leaving 100001, so this path never grows the queue past
                            ' 100001.
                            If sendQueqe.Count > 100000 Then
                                sendQueqe.Dequeue()
                            End If
                            sendQueqe.Enqueue(New KeyValuePair(Of String, Byte())(tid, smStr))
                        End SyncLock
                    End If
                Else
                    '已下线
                    '重新加入序列
                    SyncLock sendQueueLock
                        ' The same cap as in the not-connected branch above.
                        If sendQueqe.Count > 100000 Then
                            sendQueqe.Dequeue()
                        End If
                        sendQueqe.Enqueue(New KeyValuePair(Of String, Byte())(tid, smStr))
                    End SyncLock
                    ClassMyLog.WriteEntry(String.Format("{0}未发送", tid))
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ SendData" + ex.StackTrace)
        End Try
    End Sub
    '删除 删除符合条件的所有用户
    Public Function Delete(dbStr As String, t As ClassDataTransit) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).Delete
        ' Returns -1 when opening the connection or the delete raised an exception; otherwise it
        ' returns the value from the sqlCon overload.
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassDataTransit) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).Delete
        Try
            ' Deletes by the record's sn only; the other fields of t are not used.
            Dim sqlStr = "delete from dataTransit where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlCon, sqlStr)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The interface's DeleteByFlag takes its flag as the sn of the row.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).DeleteByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    Public Function DeleteBySn(sqlCon As IDbConnection, sn As Integer) As Integer
        Try
            Dim sqlStr = "delete from dataTransit where sn=" & sn
            Return SqlExecuteNonQuery(sqlCon, sqlStr)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Implements the connection-taking DeleteByFlag of the interface with the same delete by sn.
    ''' </summary>
    Private Function DeleteByFlag1(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).DeleteByFlag
        Return DeleteBySn(sqlCon, sn)
    End Function

    '获取用户
    '通过序号获取一个用户
    Public Function GetClassByFlag(dbStr As String, sn As Integer) As ClassDataTransit Implements InterfaceSqlCommon(Of ClassDataTransit).GetClassByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByUserNameNotUse(dbStr As String, userName As String) As ClassDataTransit
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByUserNameNotUse(sqlCon, userName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetClassByUserNameNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Serves the interface's string-keyed GetClassByFlag by looking up the user name.
    ''' </summary>
    Private Function GetClassByFlag1(dbStr As String, userName As String) As ClassDataTransit Implements InterfaceSqlCommon(Of ClassDataTransit).GetClassByFlag
        Return GetClassByUserNameNotUse(dbStr, userName)
    End Function
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassDataTransit
        Try
            Dim sqlStr = "select * from dataTransit where sn=" & sn
            Using r = SqlGetReader(sqlCon, sqlStr, "ClassDataTransitManager_ GetClassBySn")
                ' Returns from inside the loop, so only the first row is read; the Using still
                ' disposes the reader on that early return. No row gives Nothing.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Serves the interface's connection-taking GetClassByFlag as a lookup by sn.
    ''' </summary>
    Private Function GetClassByFlag1(sqlCon As IDbConnection, sn As Integer) As ClassDataTransit Implements InterfaceSqlCommon(Of ClassDataTransit).GetClassByFlag
        Return GetClassBySn(sqlCon, sn)
    End Function
    '获取用户名！
    Public Function GetClassByUserNameNotUse(sqlCon As IDbConnection, userName As String) As ClassDataTransit
        Try
            ' An exact match after trimming, with quotes doubled by SqlText: a'b is sent as
            ' 'a''b'.
            Dim sqlStr = "select * from dataTransit where userName='" & SqlText(Trim(userName)) & "'"
            Using r = SqlGetReader(sqlCon, sqlStr, "ClassDataTransitManager_ GetClassByUserNameNotUse")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetClassByUserNameNotUse")
        End Try
        Return Nothing
    End Function
    Private Function GetClassByFlag1(sqlCon As IDbConnection, userName As String) As ClassDataTransit Implements InterfaceSqlCommon(Of ClassDataTransit).GetClassByFlag
        Return GetClassByUserNameNotUse(sqlCon, userName)
    End Function
    ''' <summary>
    ''' Each column is converted to its field's type implicitly. A NULL or unconvertible value
    ''' throws, is logged, and gives Nothing, which the list readers skip.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassDataTransit Implements InterfaceSqlCommon(Of ClassDataTransit).GetClassFromReader
        Try
            Dim t As New ClassDataTransit

            With t
                .ip = r("ip")
                .port = r("port")
                .userName = r("userName")
                .sn = r("sn")
                .tidList = r("tidList")
                .isEnable = r("isEnable")
                ' protocolType is read as a number and converted to the enum.
                .protocolType = r("protocolType")
                .centersn = r("centersn")
            End With
            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassDataTransit) Implements InterfaceSqlCommon(Of ClassDataTransit).GetListByFlag
        ' Returns Nothing for every flag.
        Return Nothing
    End Function
    Public Function GetListByUserNameLikeNotUse(dbStr As String, userName As String) As List(Of ClassDataTransit)
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByUserNameLikeNotUse(sqlCon, userName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetListByUserNameLikeNotUse")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag1(dbStr As String, userName As String) As List(Of ClassDataTransit) Implements InterfaceSqlCommon(Of ClassDataTransit).GetListByFlag
        Return GetListByUserNameLikeNotUse(dbStr, userName)
    End Function
    Public Function GetListByUserNameLikeNotUse(sqlCon As IDbConnection, userName As String) As List(Of ClassDataTransit)
        Try
            ' Substring match: userName "ab" matches "xaby". Only quotes are escaped, so % or _ in
            ' userName still act as LIKE wildcards.
            Dim sqlStr = "select * from dataTransit where userName like '%" & SqlText(Trim(userName)) & "%'"
            Using r = SqlGetReader(sqlCon, sqlStr, "ClassDataTransitManager_ GetListByUserNameLikeNotUse")
                Dim tl As New List(Of ClassDataTransit)
                While r.Read
                    Dim t As ClassDataTransit = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        tl.Add(t)
                    End If
                End While
                Return tl
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetListByUserNameLikeNotUse")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag1(sqlCon As IDbConnection, userName As String) As List(Of ClassDataTransit) Implements InterfaceSqlCommon(Of ClassDataTransit).GetListByFlag
        Return GetListByUserNameLikeNotUse(sqlCon, userName)
    End Function
    '选中中心sn与输入的userName关键字的通道列表
    Public Function GetListByUserNameLike(dbStr As String, userName As String, centersn As Integer) As List(Of ClassDataTransit)
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByUserNameLike(sqlCon, userName, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetListByUserNameLike")
        End Try
        Return Nothing
    End Function

    Public Function GetListByUserNameLike(sqlCon As IDbConnection, userName As String, centersn As Integer) As List(Of ClassDataTransit)
        Try
            ' Trim of Nothing gives an empty string, so a Nothing name adds no name filter.
            userName = Trim(userName)
            Dim sqlStr = String.Format("select * from dataTransit where centersn={0}", centersn)
            If centersn = -1 Then
                ' 1=1 gives the optional name filter a WHERE clause to append " and ..." to.
                ' Trace: centersn 3 with " ab " gives "select * from dataTransit where centersn=3
                ' and username like '%ab%'", while -1 with "" gives "select * from dataTransit
                ' where 1=1".
                sqlStr = "select * from dataTransit where 1=1"
            End If
            If userName.Length > 0 Then
                sqlStr = String.Format("{0} and username like '%{1}%'", sqlStr, SqlText(userName))
            End If
            Using r = SqlGetReader(sqlCon, sqlStr, "ClassDataTransitManager_ GetListByUserNameLike")
                Dim tl As New List(Of ClassDataTransit)
                While r.Read
                    ' Rows that fail conversion are left out rather than ending the read.
                    Dim t As ClassDataTransit = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        tl.Add(t)
                    End If
                End While
                Return tl
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetListByUserNameLike")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As List(Of ClassDataTransit)
        ' Returns Nothing for every flag.
        Return Nothing
    End Function
    Private Function GetListByFlag1(sqlCon As IDbConnection, flag As Integer) As List(Of ClassDataTransit) Implements InterfaceSqlCommon(Of ClassDataTransit).GetListByFlag
        Return GetListByFlagNotUse(sqlCon, flag)
    End Function

    '插入
    Public Function Insert(dbStr As String, t As ClassDataTransit) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).Insert
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(sqlCon As IDbConnection, t As ClassDataTransit) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).Insert
        Try
            With t
                ' The enum is written as its integer value.
                Dim protocolType As Integer = t.protocolType
                ' isEnable is written quoted as its string form, True or False. sn is not part of
                ' the insert.
                Dim sqlStr = "INSERT INTO dataTransit  " _
                                & " (userName, ip, port, tidList, isEnable,protocolType,centersn) " _
                                & " VALUES  " _
                                & " ('" & SqlText(Trim(.userName)) & "','" & SqlText(Trim(.ip)) & "'," & .port & ",'" & SqlText(Trim(.tidList)) & "','" & .isEnable & "'," & protocolType & "," & .centersn & ")"
                Return SqlExecuteNonQuery(sqlCon, sqlStr)

            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Insert")
        End Try
        Return -1
    End Function

    '更新用户信息
    Public Function Update(dbStr As String, t As ClassDataTransit) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).Update
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites userName, ip, port, tidList, isEnable and protocolType of the row with t.sn;
    ''' centersn is not in the SET list.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassDataTransit) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).Update
        Try
            With t
                Dim protocolType As Integer = t.protocolType
                Dim sqlStr = "UPDATE    dataTransit  " _
                & " SET userName ='" & SqlText(Trim(.userName)) & "', ip ='" & SqlText(Trim(.ip)) & "', port =" & .port & ", tidList ='" & SqlText(Trim(.tidList)) & "' ,isEnable='" & .isEnable & "',protocolType=" & protocolType _
                & " where sn=" & t.sn
                Return SqlExecuteNonQuery(sqlCon, sqlStr)

            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Update")
        End Try
        Return -1
    End Function

    '文本值中的单引号加倍
    Private Shared Function SqlText(s As String) As String
        ' Trace: it's becomes it''s, which the SQL string literal reads back as one quote.
        Return Replace(s, "'", "''")
    End Function

End Class
