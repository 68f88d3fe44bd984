' Tracks connected UDP clients and routes outgoing data to them through three synchronized
' Hashtables: clients by center serial number, the same clients by socket handle, and, per
' terminal ID, the UDP state objects of each client subscribed to that terminal. Add and
' UpdateSocket keep the first two in step. AddVInfo and RemoveVInfo maintain the terminal index
' alongside the client's own vehicle list, and SendDataToClient fans a byte buffer out to every
' UDP state registered for a terminal. Where two tables are locked together, clientList is locked
' before socketClientList.
Imports System.Text
Public Class ClassUdpClientManager
    Private clientList As Hashtable    'key为客户端的CSN，值为ClassClient实例
    Private socketClientList As Hashtable    'key为客户端的socket值，值为ClassClient
    ''' <summary>
    ''' Key is a terminal ID; value is a Dictionary from center serial number to a pair of that
    ''' serial and the UdpClientStateObject captured when AddVInfo ran.
    ''' </summary>
    Private tidClientList As Hashtable
    Public Sub New()
        clientList = Hashtable.Synchronized(New Hashtable)
        socketClientList = Hashtable.Synchronized(New Hashtable)
        tidClientList = Hashtable.Synchronized(New Hashtable)
    End Sub
    ''' <summary>
    ''' Builds a diagnostic string such as "totalCount:2,uname:a,vCount:3,uname:b,vCount:0,", taking
    ''' the total from clientList and the per-user parts from a snapshot of it.
    ''' </summary>
    Public Function GetClientCount() As String
        Try
            Dim sb As New Text.StringBuilder
            sb.Append(String.Format("totalCount:{0},", clientList.Count))
            Dim l As List(Of ClassClient) = GetClientOnLine()

            For Each ci As ClassClient In l
                sb.Append(String.Format("uname:{0},vCount:{1},", ci.Username, ci.GetVinfoCount))
            Next
            Return sb.ToString
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClientBySocket")
        End Try
        Return String.Empty
    End Function
    Public Function GetClientBySocket(ByVal socket As Integer) As ClassClient
        Try
            SyncLock socketClientList.SyncRoot
                If socketClientList.ContainsKey(socket) Then
                    Return socketClientList.Item(socket)
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClientBySocket")
        End Try
        Return Nothing
    End Function
    Public Function GetClient(ByVal csn As Integer) As ClassClient
        Try
            If clientList.ContainsKey(csn) Then
                Return clientList.Item(csn)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClient")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Registers or replaces the client under both its serial and its current socket handle. Each
    ''' table is locked separately, so another thread can briefly see the client in one table but
    ''' not the other.
    ''' </summary>
    Public Sub Add(ByVal centerSn As Integer, ByVal c As ClassClient)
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
                    If Not .ContainsKey(c.udpClient.socketHandle) Then
                        .Add(c.udpClient.socketHandle, c)
                    Else
                        .Item(c.udpClient.socketHandle) = c
                    End If
                End SyncLock
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassClientManager_Add")
        End Try
    End Sub
    ''' <summary>
    ''' Removes the socket entry only if it still points to this exact client, so a newer client
    ''' that took over the same handle is not evicted. Terminal subscriptions in tidClientList are
    ''' left in place.
    ''' </summary>
    Public Sub Remove(ByVal csn As Integer)
        Try
            SyncLock clientList.SyncRoot
                If clientList.ContainsKey(csn) Then
                    Dim client As ClassClient = CType(clientList.Item(csn), ClassClient)
                    SyncLock socketClientList.SyncRoot
                        If socketClientList.ContainsKey(client.udpClient.socketHandle) AndAlso socketClientList.Item(client.udpClient.socketHandle) Is client Then
                            socketClientList.Remove(client.udpClient.socketHandle)
                        End If
                    End SyncLock
                    clientList.Remove(csn)
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClientManager_Remove")
        End Try
    End Sub

    ''' <summary>
    ''' Moves a client to a new UDP state without throwing: the old handle mapping is dropped only
    ''' if it still belongs to this client, and the new handle is mapped when u is not Nothing.
    ''' Returns False when csn is unknown.
    ''' </summary>
    Public Function UpdateSocket(ByVal csn As Integer, ByVal u As UdpClientStateObject) As Boolean
        SyncLock clientList.SyncRoot
            If clientList.ContainsKey(csn) Then
                Dim client As ClassClient = CType(clientList.Item(csn), ClassClient)
                SyncLock socketClientList.SyncRoot
                    ' The tid index is not updated here, so SendDataToClient keeps using the state
                    ' captured by AddVInfo until AddVInfo runs again for that terminal.
                    If Not client.udpClient Is Nothing AndAlso socketClientList.ContainsKey(client.udpClient.socketHandle) AndAlso socketClientList.Item(client.udpClient.socketHandle) Is client Then
                        socketClientList.Remove(client.udpClient.socketHandle)
                    End If
                    With client
                        .udpClient = u
                    End With
                    If Not u Is Nothing Then
                        socketClientList.Item(u.socketHandle) = client
                    End If
                End SyncLock
                Return True
            End If
        End SyncLock
        Return False
    End Function
    ''' <summary>
    ''' Delegates to the client's own lookup; a Nothing client or any exception gives Nothing.
    ''' </summary>
    Public Function IsContainsTid(ByVal tid As String, ByVal c As ClassClient) As ClassVehicleInfo
        Try
            Return c.IsContainsTid(tid)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The lock on tidClientList is held for the whole loop, so every Send runs while AddVInfo and
    ''' RemoveVInfo are blocked; an exception from one Send ends the loop and is logged.
    ''' </summary>
    Public Sub SendDataToClient(ByVal sendBytes() As Byte, ByVal tid As String)
        Try
            SyncLock tidClientList.SyncRoot
                If tidClientList.ContainsKey(tid) Then
                    For Each c As KeyValuePair(Of Integer, KeyValuePair(Of Integer, UdpClientStateObject)) In tidClientList.Item(tid)
                        If Not c.Value.Value Is Nothing Then
                            c.Value.Value.Send(sendBytes)
                        End If
                    Next
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendDataToClient")
        End Try
    End Sub
    Public Function GetClientOnlineString() As String
        Try
            ' This local list shadows the clientList field. If GetClientOnLine returns Nothing,
            ' the Count call below throws and the method returns an empty string.
            Dim clientList As List(Of ClassClient) = GetClientOnLine()
            Dim sb As New StringBuilder
            If Not clientList Is Nothing Then
                For Each item As ClassClient In clientList
                    ' A client whose udpClient is Nothing throws here and is skipped without
                    ' logging.
                    Try
                        If Not item Is Nothing Then
                            sb.Append(String.Format("用户名:{0},ip:{1},port:{2}", item.Username, item.udpClient.RemoteIp, item.udpClient.RemotePort))
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If
            Return "客户端数量:" & clientList.Count & "列表为:" & sb.ToString()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClientOnlineString")
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Copies the clients into a new list under the lock so callers can iterate without holding it;
    ''' returns Nothing only if the copy throws.
    ''' </summary>
    Public Function GetClientOnLine() As List(Of ClassClient)
        Try
            Dim l As New List(Of ClassClient)
            SyncLock clientList.SyncRoot
                For Each item As Object In clientList
                    If Not item Is Nothing Then
                        Dim s As DictionaryEntry = CType(item, DictionaryEntry)
                        If Not s.Value Is Nothing Then
                            l.Add(CType(s.Value, ClassClient))
                        End If
                    End If
                Next
            End SyncLock
            Return l
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClientOnLine")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Unsubscribes the client from tid on both the client and the index. An emptied inner
    ''' dictionary stays under tid, and sends to it then reach no one; exceptions are silently
    ''' ignored.
    ''' </summary>
    Public Sub RemoveVInfo(ByVal tid As String, ByVal client As ClassClient)
        Try
            With client
                .RemoveVInfo(tid)
            End With
            SyncLock tidClientList.SyncRoot
                If tidClientList.ContainsKey(tid) Then
                    Dim l As Dictionary(Of Integer, KeyValuePair(Of Integer, UdpClientStateObject)) = CType(tidClientList.Item(tid), Dictionary(Of Integer, KeyValuePair(Of Integer, UdpClientStateObject)))
                    If l.ContainsKey(client.centerSN) Then
                        l.Remove(client.centerSN)
                    End If
                End If
            End SyncLock
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Subscribes the client to tid. Calling it again for the same client replaces its entry, which
    ''' also refreshes the UDP state captured for sending. The inner dictionaries are only changed
    ''' while tidClientList is locked.
    ''' </summary>
    Public Sub AddVInfo(ByVal tid As String, ByVal vi As ClassVehicleInfo, ByVal client As ClassClient)
        Try
            client.AddVInfo(tid, vi)
            With tidClientList
                SyncLock .SyncRoot
                If .ContainsKey(tid) Then
                    Dim l As Dictionary(Of Integer, KeyValuePair(Of Integer, UdpClientStateObject)) = CType(.Item(tid), Dictionary(Of Integer, KeyValuePair(Of Integer, UdpClientStateObject)))
                    Dim c As KeyValuePair(Of Integer, UdpClientStateObject) = New KeyValuePair(Of Integer, UdpClientStateObject)(client.centerSN, client.udpClient)
                    If Not l.ContainsKey(client.centerSN) Then
                        l.Add(client.centerSN, c)
                    Else
                        l.Item(client.centerSN) = c
                    End If
                Else
                    Dim d As New Dictionary(Of Integer, KeyValuePair(Of Integer, UdpClientStateObject))
                    Dim c As KeyValuePair(Of Integer, UdpClientStateObject) = New KeyValuePair(Of Integer, UdpClientStateObject)(client.centerSN, client.udpClient)
                    d.Add(client.centerSN, c)
                    .Add(tid, d)
                End If
                End SyncLock
            End With
        Catch ex As Exception

        End Try
    End Sub
End Class
