' Routes outgoing data to the TCP connections that asked to track particular terminal IDs. Two
' synchronized tables hold the state: socketHash maps a socket handle to that connection's
' subscription record, and tidHash maps each terminal ID to a record pointing at the connection
' that claimed it most recently. SetTrack registers or replaces a connection's ID list and starts
' a 30-second sweep timer, and BatchTrack sends data through whichever connection an ID maps to.
' Entries are dropped when a connection raises clientDispose or when the sweep finds it no longer
' connected, and ClientDispose stops the timer once no connections remain.
Imports NetLibrary
Imports NetLibrary.TITCP
Imports CommonDll.ClassMyLog
Imports NetLibrary.ModuleSql
Imports NetLibrary.PublicTerminalFunc

Public Class ClassTrackTidManager

    ''' <summary>
    ''' Subscription record holding a connection, the time of its last SetTrack, and its parsed ID
    ''' list. The same type fills both tables, but each tidHash entry is its own instance, separate
    ''' from the socketHash one.
    ''' </summary>
    Private Class ClassSocketTid
        Public Sub SendData(ByVal b() As Byte)
            ' Data is sent only when a connection is present and reports Connected; otherwise it
            ' is dropped without any error.
            If (b IsNot Nothing) And (Itcp IsNot Nothing) And (b IsNot Nothing) Then
                If Itcp.Connected Then
                    Itcp.Send(b)
                End If
            End If
        End Sub

        Public Sub SendData(ByVal sendData As String)
            ' Nothing and empty strings are skipped, so only non-empty text reaches the socket.
            If (sendData IsNot Nothing AndAlso sendData.Length > 0) And (Itcp IsNot Nothing) Then
                If Itcp.Connected Then
                    Itcp.Send(sendData)
                End If
            End If
        End Sub
        Public Property Itcp As TITCP
        Public Property ListenTime As DateTime = Now
        Public Property TidListStr As String
            Set(ByVal value As String)
                _TidListStr = value
                Dim sArray() As String = (value).Split(" ")
                Me.TidList.Clear()
                For Each item As String In sArray
                    If Trim(item).Length > 0 Then
                        Me.TidList.Add(item)
                    End If
                Next
            End Set
            Get
                Return _TidListStr
            End Get
        End Property
        Private _TidListStr As String
        Public Property TidList As New List(Of String)
    End Class

    Private socketHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Synchronized makes single Add, Remove and lookup calls thread-safe, but not enumeration,
    ''' which is why the sweep locks SyncRoot.
    ''' </summary>
    Private tidHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private WithEvents checkTimer As New System.Timers.Timer
    Public Sub New()
        ' 30000 ms gives a 30-second sweep. The timer is not started here; SetTrack starts it on
        ' first use.
        checkTimer.Interval = 30000
    End Sub

    Public Sub SetTrack(ByVal tidListStr As String, ByVal itcp As TITCP)
        Try
            If itcp IsNot Nothing Then
                ' The Hashtable indexer returns Nothing for a missing key, which selects the add
                ' branch below.
                Dim obj As ClassSocketTid = socketHash(itcp.socketHandle)
                If obj IsNot Nothing Then
                    '更新
                    For Each oldTid As String In obj.TidList
                        Dim oldObj As ClassSocketTid = tidHash(oldTid)
                        If oldObj IsNot Nothing AndAlso oldObj.Itcp Is itcp Then
                            tidHash.Remove(oldTid)
                        End If
                    Next
                    obj.TidListStr = tidListStr
                    obj.ListenTime = Now
                    ' Add throws on an existing key, so the entry is removed first and the same
                    ' record is stored again.
                    socketHash.Remove(itcp.socketHandle)
                    socketHash.Add(itcp.socketHandle, obj)
                Else
                    '添加
                    obj = New ClassSocketTid
                    obj.ListenTime = Now
                    obj.Itcp = itcp
                    obj.TidListStr = tidListStr
                    socketHash.Add(itcp.socketHandle, obj)
                    ' Removing before adding keeps exactly one ClientDispose handler attached,
                    ' even if the same connection object registers again after its record was
                    ' cleared.
                    RemoveHandler itcp.clientDispose, AddressOf ClientDispose
                    AddHandler itcp.clientDispose, AddressOf ClientDispose
                End If

                ' Each listed ID is pointed at this connection, overriding any earlier claim. For
                ' example, if conn1 tracks "A B" and conn2 later tracks "B", then B routes to
                ' conn2. When conn1 is disposed, B stays mapped because its record no longer
                ' points at conn1.
                For Each item As String In obj.TidList
                    Dim obj2 As ClassSocketTid = tidHash(item)
                    If obj2 Is Nothing Then
                        obj2 = New ClassSocketTid
                        obj2.Itcp = itcp
                        obj2.ListenTime = Now
                        obj2.TidListStr = tidListStr
                        tidHash.Add(item, obj2)
                    Else
                        obj2.Itcp = itcp
                        obj2.ListenTime = Now
                        obj2.TidListStr = tidListStr
                        tidHash.Remove(item)
                        tidHash.Add(item, obj2)
                    End If
                Next
                ' Start on a timer that is already running just leaves it enabled, so repeated
                ' SetTrack calls are harmless.
                checkTimer.Start()
            End If
        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so a failed registration can leave the two
            ' tables partly updated.
            WriteException(ex, TraceEventType.Critical, "ClassTrackTid_SetTrack")
        End Try
    End Sub

    Public Sub BatchTrack(ByVal tid As String, ByVal sendData As String)
        Try
            ' An unknown ID returns Nothing, and the data is silently not sent.
            Dim obj As ClassSocketTid = tidHash(tid)
            If obj IsNot Nothing Then
                obj.SendData(sendData)
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTrackTid_BatchTrackSTR")
        End Try
    End Sub

    Public Sub BatchTrack(ByVal tid As String, ByVal sendData() As Byte)
        Try
            Dim obj As ClassSocketTid = tidHash(tid)
            If obj IsNot Nothing Then
                obj.SendData(sendData)
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTrackTid_BatchTrackB")
        End Try
    End Sub

    ''' <summary>
    ''' Runs when a connection is disposed. It removes from tidHash only those of its IDs that are
    ''' still mapped to that connection.
    ''' </summary>
    Public Sub ClientDispose(ByVal sender As Object, ByVal socketHandle As Integer)
        Try
            ' The handle comes from the disposing connection's event. An unregistered handle falls
            ' through to the timer check.
            Dim obj As ClassSocketTid = Me.socketHash(socketHandle)
            If obj IsNot Nothing Then
                For Each item As String In obj.TidList
                    Dim obj2 As ClassSocketTid = Me.tidHash(item)
                    ' Only IDs still owned by this connection are removed, for the same takeover
                    ' reason as in SetTrack.
                    If obj2 IsNot Nothing AndAlso obj2.Itcp Is obj.Itcp Then
                        tidHash.Remove(item)
                    End If
                Next
                socketHash.Remove(socketHandle)
            End If

            ' Once no connections are registered, the sweep stops; the next SetTrack restarts it.
            If socketHash.Count = 0 Then
                checkTimer.Stop()
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTrackTid_ClientDispose")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread every 30 seconds. It catches connections that dropped without
    ''' raising clientDispose.
    ''' </summary>
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            '检查标记的socket，停止数据转发

            Dim disconnectList As New List(Of ClassSocketTid)
            ' Candidates are only collected while SyncRoot is held, because removing from a
            ' Hashtable during enumeration throws. Removal happens after the lock is released.
            SyncLock Me.socketHash.SyncRoot
            For Each item As ClassSocketTid In Me.socketHash.Values
                If item IsNot Nothing Then
                    If item.Itcp IsNot Nothing Then
                        If Not item.Itcp.Connected Then
                            disconnectList.Add(item)
                        End If
                    Else
                        ' A record with no connection is also collected. Its socketHash entry can
                        ' only be removed when a connection is present, because the handle key
                        ' comes from it.
                        disconnectList.Add(item)
                    End If

                End If
            Next
            End SyncLock

            For Each item As ClassSocketTid In disconnectList
                ' Each record has its own Try, so one failure does not stop the rest of the sweep.
                Try
                    For Each tidItem As String In item.TidList
                        Dim obj2 As ClassSocketTid = Me.tidHash(tidItem)
                        If obj2 IsNot Nothing AndAlso obj2.Itcp Is item.Itcp Then
                            tidHash.Remove(tidItem)
                        End If
                    Next
                    If item.Itcp IsNot Nothing Then
                        socketHash.Remove(item.Itcp.socketHandle)
                    End If
                Catch ex As Exception
                    WriteException(ex, TraceEventType.Critical, "checkTimer_Elapsed1")
                End Try
            Next

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "checkTimer_Elapsed")
        End Try
    End Sub
End Class
