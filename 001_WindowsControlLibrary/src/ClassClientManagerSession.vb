' Keeps a registry of clients by session id, plus an index from terminal id to the sessions that
' follow that vehicle. Each session entry pairs the session id with an opaque session object
' supplied by the caller. AddVInfo and RemoveVInfo keep the client's own vehicle list and that
' index in step. Remove drops the session and also takes it out of the index for every vehicle the
' client still lists. No send method exists, so callers fetch the session objects with
' GetClientListByTid.
Imports NetLibrary
Imports CommonDll
Imports System.Text

Public Class ClassClientManagerSession
    ''' <summary>
    ''' Maps terminal id to Dictionary(Of String, KeyValuePair(Of String, Object)) keyed by
    ''' sessionID; the inner dictionaries are only changed here under tidClientList.SyncRoot.
    ''' </summary>
    Private tidClientList As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Maps session id to ClassClient.
    ''' </summary>
    Private sessionClientList As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Same format as "totalCount:1,uname:a,vCount:2,"; the total comes from the table before the
    ''' snapshot is taken.
    ''' </summary>
    Public Function GetClientCount() As String
        Try
            Dim sb As StringBuilder = New StringBuilder()
            sb.Append(String.Format("totalCount:{0},", sessionClientList.Count))
            Dim list = GetClientOnLine()
            For Each item In list
                sb.Append(String.Format("uname:{0},vCount:{1},", item.Username, item.GetVinfoCount()))
            Next
            Return sb.ToString
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClientBySocket")
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Returns Nothing for an unknown session or on failure.
    ''' </summary>
    Public Function GetClientBySessionID(ByVal sessionID As Object) As ClassClient
        Try
            SyncLock sessionClientList.SyncRoot
                If sessionClientList.ContainsKey(sessionID) Then
                    Return sessionClientList.Item(sessionID)
                End If
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClientBySessionID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The entry is keyed by c.sessionID; an existing entry with that key is replaced.
    ''' </summary>
    Public Sub Add(ByVal sessionID As String, ByVal c As ClassClient)
        Try
            With sessionClientList
                SyncLock .SyncRoot
                    If Not .ContainsKey(c.sessionID) Then
                        .Add(c.sessionID, c)
                    Else
                        .Item(c.sessionID) = c
                    End If
                End SyncLock
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassClientManager_Add")
        End Try
    End Sub
    ''' <summary>
    ''' Holds sessionClientList.SyncRoot and then tidClientList.SyncRoot inside it; AddVInfo and
    ''' RemoveVInfo take only the inner lock, so the two can't wait on each other in opposite order.
    ''' Hashtable.Item gives Nothing for an unknown id, so such a call does nothing.
    ''' </summary>
    Public Sub Remove(ByVal sessionID As String)
        Try
            SyncLock sessionClientList.SyncRoot
                Dim c As ClassClient = sessionClientList.Item(sessionID)
                If (c IsNot Nothing) Then
                    sessionClientList.Remove(sessionID)

                    ' 清除车辆信息
                    Dim vInfoList = c.GetVInfoList()
                    If (vInfoList IsNot Nothing) Then
                        SyncLock tidClientList.SyncRoot
                            For Each vi As ClassVehicleInfo In vInfoList
                                ' A terminal with no entry gives Nothing and is skipped; the
                                ' emptied inner dictionaries stay in the index.
                                Dim vClientList As Dictionary(Of String, KeyValuePair(Of String, Object)) = tidClientList.Item(vi.TerminalID)
                                If vClientList IsNot Nothing Then
                                    vClientList.Remove(sessionID)
                                End If
                            Next
                        End SyncLock
                    End If
                End If
            End SyncLock

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClientManger_Remove")
        End Try
    End Sub

    Public Function IsContainsTid(ByVal tid As String, ByVal c As ClassClient) As ClassVehicleInfo
        Try
            Return c.IsContainsTid(tid)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' On an exception this returns True, so the caller keeps sending; an emptied subscriber set
    ''' also counts as True.
    ''' </summary>
    Public Function IsNeedSendTid(ByVal tid As String) As Boolean
        Try
            SyncLock tidClientList.SyncRoot
                Return tidClientList.ContainsKey(tid)
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsNeedSendTid")
        End Try
        Return True
    End Function
    Public Function GetClientOnlineString() As String
        Try
            Dim list As List(Of ClassClient) = GetClientOnLine()
            Dim sb As StringBuilder = New StringBuilder()
            If list IsNot Nothing Then
                For Each ic As ClassClient In list
                    Try
                        If ic IsNot Nothing Then
                            ' Only an Itcp whose runtime type is exactly TITCP shows its address;
                            ' any other kind of client is listed with empty fields, e.g.
                            ' "用户名:u1,ip:,port:".
                            If ic.Itcp IsNot Nothing AndAlso ic.Itcp.GetType Is GetType(TITCP) Then
                                sb.Append(String.Format("用户名:{0},ip:{1},port:{2}", ic.Username, ic.Itcp.RemoteIp, ic.Itcp.RemotePort))
                            Else
                                sb.Append(String.Format("用户名:{0},ip:{1},port:{2}", ic.Username, "", ""))
                            End If
                        End If
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClientOnlineString111")
                    End Try
                Next
            End If
            ' A Nothing list makes list.Count throw, and the outer handler then returns an empty
            ' string.
            Return "客户端数量:" & list.Count & "列表为:" & sb.ToString()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClientOnlineString")
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Takes a snapshot of the session table under its lock, so the caller can walk it freely;
    ''' returns Nothing on failure.
    ''' </summary>
    Public Function GetClientOnLine() As List(Of ClassClient)
        Try
            Dim l As List(Of ClassClient) = New List(Of ClassClient)
            SyncLock sessionClientList.SyncRoot
                Dim ic = sessionClientList.GetEnumerator
                While (ic.MoveNext)
                    If ic.Current IsNot Nothing Then
                        Dim d As DictionaryEntry = CType(ic.Current, DictionaryEntry)
                        If d.Value IsNot Nothing Then
                            l.Add(CType(d.Value, ClassClient))
                        End If
                    End If
                End While
            End SyncLock
            Return l
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClientOnLine")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Updates the client first, then removes only this session from the terminal's set; errors are
    ''' swallowed without logging.
    ''' </summary>
    Public Sub RemoveVInfo(ByVal tid As String, ByVal client As ClassClient)
        Try
            client.RemoveVInfo(tid)
            SyncLock tidClientList.SyncRoot
                If tidClientList.ContainsKey(tid) Then
                    Dim list As Dictionary(Of String, KeyValuePair(Of String, Object)) = tidClientList.Item(tid)
                    If list.ContainsKey(client.sessionID) Then
                        list.Remove(client.sessionID)
                    End If
                End If
            End SyncLock
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Pairs the caller's session object with client.sessionID. Example: tid "T1" first subscribed
    ''' by session "s1" becomes {"s1"→("s1", obj1)}; calling again for "s1" replaces obj1 with the
    ''' new object.
    ''' </summary>
    Public Sub AddVInfo(ByVal tid As String, ByVal vi As ClassVehicleInfo, ByVal client As ClassClient, ByVal session As Object)
        Try
            client.AddVInfo(tid, vi)
            SyncLock tidClientList.SyncRoot
                With tidClientList
                    If .ContainsKey(tid) Then
                        Dim list As Dictionary(Of String, KeyValuePair(Of String, Object)) = tidClientList.Item(tid)
                        Dim sp As KeyValuePair(Of String, Object) = New KeyValuePair(Of String, Object)(client.sessionID, session)
                        If Not list.ContainsKey(client.sessionID) Then
                            list.Add(client.sessionID, sp)
                        Else
                            list.Item(client.sessionID) = sp
                        End If
                    Else
                        Dim list As Dictionary(Of String, KeyValuePair(Of String, Object)) = New Dictionary(Of String, KeyValuePair(Of String, Object))
                        Dim sp As KeyValuePair(Of String, Object) = New KeyValuePair(Of String, Object)(client.sessionID, session)
                        list.Add(client.sessionID, sp)
                        .Add(tid, list)
                    End If
                End With
            End SyncLock

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddVInfo")
        End Try
    End Sub

    ''' <summary>
    ''' Hands back the inner dictionary stored in the index itself, read without a lock; Nothing
    ''' when the terminal has never been subscribed to.
    ''' </summary>
    Public Function GetClientListByTid(ByVal tid As String) As Dictionary(Of String, KeyValuePair(Of String, Object))
        Try
            If tidClientList.ContainsKey(tid) Then
                Return tidClientList.Item(tid)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClientListByTid")
        End Try
        Return Nothing
    End Function

End Class
