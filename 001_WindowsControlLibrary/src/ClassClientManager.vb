' Keeps a registry of connected clients in three synchronized hashtables: one by center serial
' number, one by socket handle, and one by terminal id that records which clients follow which
' vehicle. Add puts a client into the first two. AddVInfo and RemoveVInfo update the client's own
' vehicle list and then the terminal-id index. SendDataToClient uses that index to push bytes to
' every subscriber whose connection is up. Errors are caught and logged through ClassMyLog, and
' the call then returns Nothing, an empty string or True instead.
Imports NetLibrary
Imports CommonDll
Imports System.Text

Public Class ClassClientManager


    ''' <summary>
    ''' Maps center serial number (Int32) to ClassClient; its SyncRoot is also held while Remove
    ''' deletes from socketClientList.
    ''' </summary>
    Private clientList As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Maps Itcp.socketHandle to ClassClient, so a client can be found from the socket that raised
    ''' an event.
    ''' </summary>
    Private socketClientList As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Maps terminal id to a Dictionary(Of Int32, KeyValuePair(Of Int32, TITCP)) keyed by centerSN;
    ''' the inner dictionaries are not synchronized, so this class only changes or walks them while
    ''' holding tidClientList.SyncRoot.
    ''' </summary>
    Private tidClientList As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Builds text such as "totalCount:2,uname:a,vCount:3,uname:b,vCount:0,"; the total is read
    ''' before the snapshot is taken, so it can differ from the entries listed after it, and if
    ''' GetClientOnLine yields Nothing the loop throws and the result is an empty string.
    ''' </summary>
    Public Function GetClientCount() As String
        Try
            Dim sb As StringBuilder = New StringBuilder()
            sb.Append(String.Format("totalCount:{0},", clientList.Count))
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
    ''' Returns Nothing when the handle is unknown or the lookup fails.
    ''' </summary>
    Public Function GetClientBySocket(ByVal socket As Int32) As ClassClient
        Try
            SyncLock socketClientList.SyncRoot
                If socketClientList.ContainsKey(socket) Then
                    Return socketClientList.Item(socket)
                End If
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClientBySocket")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Uses no explicit lock; Hashtable.Item returns Nothing for a missing key, so a Remove that
    ''' lands between the two calls still yields Nothing.
    ''' </summary>
    Public Function GetClient(ByVal csn As Int32) As ClassClient
        Try
            If clientList.ContainsKey(csn) Then
                Return clientList.Item(csn)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClient")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Works as an upsert: a second Add with the same centerSN or socket handle replaces the
    ''' earlier client. The two locks are taken one after the other, not nested, so for a moment the
    ''' client can be in clientList but not yet in socketClientList, and if c.Itcp is Nothing the
    ''' first table is already updated when the exception is logged.
    ''' </summary>
    Public Sub Add(ByVal centerSn As Int32, ByVal c As ClassClient)
        Try
            With clientList
                SyncLock .SyncRoot
                    If Not .ContainsKey(centerSn) Then
                        .Add(centerSn, c)
                    Else
                        .Item(centerSn) = c
                    End If
                End SyncLock
            End With

            With socketClientList
                SyncLock .SyncRoot
                    If Not .ContainsKey(c.Itcp.socketHandle) Then
                        .Add(c.Itcp.socketHandle, c)
                    Else
                        .Item(c.Itcp.socketHandle) = c
                    End If
                End SyncLock
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassClientManager_Add")
        End Try
    End Sub
    ''' <summary>
    ''' An unknown csn leaves every table unchanged.
    ''' </summary>
    Public Sub Remove(ByVal csn As Int32)
        Try
            SyncLock clientList.SyncRoot
                If clientList.ContainsKey(csn) Then
                    Dim c As ClassClient = clientList.Item(csn)
                    ' The socket entry, if it still holds this client, is removed before the
                    ' center entry, both under the clientList lock. Subscriptions in
                    ' tidClientList are left as they are.
                    If socketClientList.ContainsKey(c.Itcp.socketHandle) AndAlso socketClientList.Item(c.Itcp.socketHandle) Is c Then
                        socketClientList.Remove(c.Itcp.socketHandle)
                    End If
                    clientList.Remove(csn)
                End If
            End SyncLock

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClientManger_Remove")
        End Try
    End Sub

    ''' <summary>
    ''' Delegates to the client; a Nothing client or any failure gives Nothing.
    ''' </summary>
    Public Function IsContainsTid(ByVal tid As String, ByVal c As ClassClient) As ClassVehicleInfo
        Try
            Return c.IsContainsTid(tid)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' True only when some client has ever subscribed to tid; RemoveVInfo leaves an empty inner
    ''' dictionary behind, so True can also mean nobody is listening now, and on an exception the
    ''' answer is True so the caller keeps sending.
    ''' </summary>
    Public Function IsNeedSendTid(ByVal tid As String) As Boolean
        Try
            SyncLock tidClientList.SyncRoot
                If tidClientList.ContainsKey(tid) Then
                    Return True
                Else
                    Return False
                End If
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsNeedSendTid")
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Sends while holding tidClientList.SyncRoot, so AddVInfo and RemoveVInfo for any terminal
    ''' wait until every send has finished; an exception from one Send is caught outside the loop,
    ''' and the subscribers after it get nothing.
    ''' </summary>
    Public Sub SendDataToClient(ByVal sendBytes() As Byte, ByVal tid As String)
        Try
            SyncLock tidClientList.SyncRoot
                If tidClientList.ContainsKey(tid) Then
                    For Each item As KeyValuePair(Of Int32, KeyValuePair(Of Int32, TITCP)) In tidClientList.Item(tid)
                        If item.Value.Value.Connected Then
                            item.Value.Value.Send(sendBytes)
                        End If
                    Next
                End If
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendDataToClient")
        End Try
    End Sub

    Public Function GetClientOnlineString() As String
        Try
            Dim list As List(Of ClassClient) = GetClientOnLine()
            Dim sb As StringBuilder = New StringBuilder()
            If list IsNot Nothing Then
                For Each ic As ClassClient In list
                    Try
                        If ic IsNot Nothing AndAlso ic.Itcp IsNot Nothing Then
                            sb.Append(String.Format("用户名:{0},ip:{1},port:{2}", ic.Username, ic.Itcp.RemoteIp, ic.Itcp.RemotePort))
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If
            Return "客户端数量:" & list.Count & "列表为:" & sb.ToString()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClientOnlineString")
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Copies the clients into a new list under the lock, so callers can walk the result without
    ''' locking; returns Nothing on failure.
    ''' </summary>
    Public Function GetClientOnLine() As List(Of ClassClient)
        Try
            Dim l As List(Of ClassClient) = New List(Of ClassClient)
            SyncLock clientList.SyncRoot
                Dim ic = clientList.GetEnumerator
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
    ''' Removes the vehicle from the client's own list first, then only this client's centerSN from
    ''' the terminal's subscriber set; errors are swallowed without logging.
    ''' </summary>
    Public Sub RemoveVInfo(ByVal tid As String, ByVal client As ClassClient)
        Try
            client.RemoveVInfo(tid)
            SyncLock tidClientList.SyncRoot
                If tidClientList.ContainsKey(tid) Then
                    Dim list As Dictionary(Of Int32, KeyValuePair(Of Int32, TITCP)) = tidClientList.Item(tid)
                    If list.ContainsKey(client.centerSN) Then
                        list.Remove(client.centerSN)
                    End If
                End If
            End SyncLock
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Stores the client's current Itcp under its centerSN, and a repeated call replaces that pair.
    ''' Example: a first call for tid "T1" by centerSN 5 creates {5→(5, tcp5)}; a later call by
    ''' centerSN 7 gives {5→…, 7→(7, tcp7)}.
    ''' </summary>
    Public Sub AddVInfo(ByVal tid As String, ByVal vi As ClassVehicleInfo, ByVal client As ClassClient)
        Try
            client.AddVInfo(tid, vi)
            With tidClientList
                SyncLock .SyncRoot
                    If .ContainsKey(tid) Then
                        Dim list As Dictionary(Of Int32, KeyValuePair(Of Int32, TITCP)) = tidClientList.Item(tid)
                        Dim sp As KeyValuePair(Of Int32, TITCP) = New KeyValuePair(Of Int32, TITCP)(client.centerSN, client.Itcp)
                        If Not list.ContainsKey(client.centerSN) Then
                            list.Add(client.centerSN, sp)
                        Else
                            list.Item(client.centerSN) = sp
                        End If
                    Else
                        Dim list As Dictionary(Of Int32, KeyValuePair(Of Int32, TITCP)) = New Dictionary(Of Int32, KeyValuePair(Of Int32, TITCP))
                        Dim sp As KeyValuePair(Of Int32, TITCP) = New KeyValuePair(Of Int32, TITCP)(client.centerSN, client.Itcp)
                        list.Add(client.centerSN, sp)
                        .Add(tid, list)
                    End If
                End SyncLock
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddVInfo")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the inner dictionary held in the index itself, read without a lock, so changes made
    ''' through it or through AddVInfo/RemoveVInfo are visible on both sides; Nothing when no one
    ''' has subscribed.
    ''' </summary>
    Public Function GetClientListByTid(ByVal tid As String) As Dictionary(Of Int32, KeyValuePair(Of Int32, TITCP))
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
