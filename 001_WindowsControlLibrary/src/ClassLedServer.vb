' Keeps a registry of connected LED servers and routes terminal data to them. Each server is tied
' to a TCP connection, a user account and the list of vehicle terminals it follows. Every method
' that reads or changes the registry locks the list. SyncLock is reentrant on one thread, so
' methods that call each other under the lock do not block. A one-minute timer closes and drops
' entries whose last event is more than five minutes old, so callers keep LastEventTime fresh
' through UpdateLastTime. Messages for a terminal go to every server holding that ID, and incoming
' byte streams are cut into frames at marker bytes and handed out through FoundSplit.
Imports NetLibrary
Imports CommonDll
Public Class ClassLedServerManager

    ''' <summary>
    ''' Shared registry and the lock object for every SyncLock in this class; index values handed
    ''' out by the lookup methods are positions in this list.
    ''' </summary>
    Private ledServerList As List(Of ClassLedServer) = New List(Of ClassLedServer)
    ''' <summary>
    ''' WithEvents lets the Handles clause below attach the sweep to Elapsed.
    ''' </summary>
    Private WithEvents TimerForLedServerLogin As System.Timers.Timer
    ''' <summary>
    ''' Raised only by SendByteToLed; the argument order here differs from that method's parameter
    ''' order.
    ''' </summary>
    Public Event needSendDataToTerminal(ByVal tid As String, ByVal sendInfoByte() As Byte, ByVal ledServer As ClassTcpServer, ByVal writeLog As Boolean, ByVal ti As ClassTerminalLoginInfo)
    ''' <summary>
    ''' Raised once per frame by GetSplit, with the terminal ID passed as the sender object.
    ''' </summary>
    Public Event FoundSplit(ByVal o As Object, ByVal b() As Byte)
    ''' <summary>
    ''' Returns the live list, not a copy; callers that iterate or index it must SyncLock on it to
    ''' stay in step with the timer sweep.
    ''' </summary>
    Public Function GetLEDServerList() As List(Of ClassLedServer)
        Return Me.ledServerList
    End Function
    Public Sub New()
        TimerForLedServerLogin = New System.Timers.Timer
        With TimerForLedServerLogin
            ' Interval is in milliseconds, so the sweep runs once a minute; AutoReset defaults to
            ' True, so it repeats until the timer stops.
            .Interval = 60000
            .Start()
        End With
    End Sub

    ''' <summary>
    ''' Removes the vehicle whose TerminalID matches v from the first server with this centre
    ''' number; does nothing when either lookup misses.
    ''' </summary>
    Public Sub RemoveVehicleByCentersn(ByVal csn As Integer, ByVal v As ClassVehicleInfo)
        SyncLock Me.ledServerList
            Try
                ' The SyncLock inside this call re-enters the lock already held on this thread, so
                ' it does not block.
                Dim lsi As Integer = GetLedServerByCenterSN(csn)
                If lsi = -1 Then Exit Sub
                Dim ti As Integer = IsContainsTerminal(ledServerList(lsi).TerminalList, v)
                If ti <> -1 Then
                    ledServerList(lsi).TerminalList.Remove(ledServerList(lsi).TerminalList(ti))
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "RemoveVehicleByCentersn")
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Upsert: a vehicle with a new TerminalID is appended, and one with a known ID replaces the
    ''' stored object in place, so this method never leaves two entries with the same ID.
    ''' </summary>
    Public Sub AddVehicleByCentersn(ByVal csn As Integer, ByVal v As ClassVehicleInfo)
        SyncLock Me.ledServerList
            Try
                Dim lsi As Integer = GetLedServerByCenterSN(csn)
                If lsi = -1 Then Exit Sub
                Dim ti As Integer = IsContainsTerminal(ledServerList(lsi).TerminalList, v)
                If ti = -1 Then
                    ledServerList(lsi).TerminalList.Add(v)
                Else
                    ledServerList(lsi).TerminalList(ti) = v
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddVehicleByCentersn")
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Linear search returning the position of the first vehicle with the same TerminalID, or -1
    ''' when none matches, tmList is empty or an exception is logged. It takes no lock, so callers
    ''' hold the list lock, as both callers above do.
    ''' </summary>
    Public Function IsContainsTerminal(ByVal tmList As List(Of ClassVehicleInfo), ByVal v As ClassVehicleInfo) As Integer
        Try
            Dim ls As Integer = 0
            For Each ce As ClassVehicleInfo In tmList
                If (ce.TerminalID = v.TerminalID) Then
                    Return ls
                End If
                ls = ls + 1
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsTerminal")
        End Try

        Return -1
    End Function
    ''' <summary>
    ''' Elapsed fires on a thread-pool thread every 60 s; it and the other calls that touch
    ''' ledServerList take turns under a lock on the list.
    ''' </summary>
    Private Sub TimerForLedServerLogin_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerForLedServerLogin.Elapsed

        SyncLock Me.ledServerList
            Try
                ' Entries are collected first and removed after the loop, because removing from a
                ' List during For Each throws InvalidOperationException.
                Dim removeLedlist As New List(Of ClassLedServer)
                For Each LED As ClassLedServer In Me.ledServerList
                    Try
                        ' DateDiff with Minute counts minute boundaries crossed. An entry last
                        ' touched at 10:00:00 still counts 5 at 10:05:59 and is kept; the first
                        ' tick after 10:06:00 drops it.
                        If DateDiff(DateInterval.Minute, LED.LastEventTime, Now) > 5 Then
                            ' Close runs before the Add, so an entry whose Close throws stays in
                            ' the list and is tried again on the next tick.
                            LED.ItcpLed.Close()
                            removeLedlist.Add(LED)
                        End If
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "TimerForLedServerLogin_Tick")
                    End Try
                Next
                For Each Led As ClassLedServer In removeLedlist
                    Me.ledServerList.Remove(Led)
                Next
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "TimerForLedServerLogin_Tick")
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Appends without checking for a duplicate socket or user; the lookup methods below return the
    ''' first match.
    ''' </summary>
    Public Sub Add(ByVal ls As ClassLedServer)
        SyncLock Me.ledServerList
            Me.ledServerList.Add(ls)
        End SyncLock
    End Sub
    ''' <summary>
    ''' lsIndex must be in range; this method does not catch the out-of-range exception. An index
    ''' read earlier points to a different entry once the timer removes an entry before it, unless
    ''' the caller holds SyncLock on GetLEDServerList() from reading the index to this call.
    ''' </summary>
    Public Sub Update(ByVal lsIndex As Integer, ByVal ls As ClassLedServer)
        SyncLock Me.ledServerList
            Me.ledServerList.Item(lsIndex) = ls
        End SyncLock
    End Sub
    ''' <summary>
    ''' Refreshing LastEventTime is what keeps an entry out of the timer sweep; the index rule from
    ''' Update applies here too.
    ''' </summary>
    Public Sub UpdateLastTime(ByVal lsIndex As Integer, ByVal lastTime As Date)
        SyncLock Me.ledServerList
            Me.ledServerList.Item(lsIndex).LastEventTime = lastTime
        End SyncLock
    End Sub
    ''' <summary>
    ''' Identifies a server by its socket handle; returns the first entry with that handle, or
    ''' Nothing when none matches or an exception is logged.
    ''' </summary>
    Public Function GetLedServer(ByVal itcp As TITCP) As ClassLedServer
        SyncLock Me.ledServerList
            Try
                Dim i As Integer = 0
                While i < Me.ledServerList.Count
                    If Me.ledServerList.Item(i).ItcpLed.socketHandle = itcp.socketHandle Then
                        Return Me.ledServerList.Item(i)
                    End If
                    i += 1
                End While
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLedServer")
            End Try
            Return Nothing
        End SyncLock
    End Function
    ''' <summary>
    ''' Same match as GetLedServer, returning the position instead of the entry, or -1 on a miss.
    ''' </summary>
    Public Function GetLedServerIndex(ByVal itcp As TITCP) As Integer
        SyncLock Me.ledServerList
            Try
                Dim i As Integer = 0
                While i < Me.ledServerList.Count
                    If Me.ledServerList.Item(i).ItcpLed.socketHandle = itcp.socketHandle Then
                        Return i
                    End If
                    i += 1
                End While
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLedServerIndex")
            End Try
            Return -1
        End SyncLock
    End Function
    ''' <summary>
    ''' Returns the position of the first entry whose account centre number equals csn, or -1.
    ''' </summary>
    Public Function GetLedServerByCenterSN(ByVal csn As Integer) As Integer
        SyncLock Me.ledServerList
            Try
                Dim i As Integer = 0
                While i < Me.ledServerList.Count
                    If ledServerList(i).UserInfo.CenterSN = csn Then
                        Return i
                    End If
                    i += 1
                End While
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLedServerByCenterSN")
            End Try
            Return -1
        End SyncLock
    End Function
    ''' <summary>
    ''' Matches on user name and password, both compared after ToLower so case is ignored. And (not
    ''' AndAlso) evaluates both comparisons; a Nothing name or password on either side throws, is
    ''' logged, and yields -1.
    ''' </summary>
    Public Function GetLedServerIndex(ByVal ls As ClassLedServer) As Integer
        SyncLock Me.ledServerList
            Try
                Dim i As Integer = 0
                While i < Me.ledServerList.Count

                    Dim lst As ClassLedServer = Me.ledServerList.Item(i)
                    If (lst.UserInfo.UserName.ToLower = ls.UserInfo.UserName.ToLower And lst.UserInfo.UserPwd.ToLower = ls.UserInfo.UserPwd.ToLower) Then
                        Return i
                    End If
                    lst = Nothing
                    i = i + 1
                End While
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLedServerIndex")
            End Try
            Return -1
        End SyncLock
    End Function
    ''' <summary>
    ''' Gives the same result as GetLedServerIndex(TITCP); a value other than -1 means the socket
    ''' belongs to a registered server.
    ''' </summary>
    Public Function IsLedServerLogin(ByVal itcp As TITCP) As Integer
        SyncLock Me.ledServerList
            Try
                Dim i As Integer
                For i = 0 To Me.ledServerList.Count - 1
                    If Me.ledServerList.Item(i).ItcpLed.socketHandle = itcp.socketHandle Then
                        Return i
                    End If
                Next i
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsLedServerLogin")
            End Try
            Return -1
        End SyncLock
    End Function
    ''' <summary>
    ''' Filters tList down to the terminals present in the server at lsIndex, keeping tList's order;
    ''' tList IDs A, B, C with the server holding B and C returns B, C. An empty result means no
    ''' match, while Nothing means an exception such as an out-of-range index was logged.
    ''' </summary>
    Public Function GetOnlineTerminalListByItcp(ByVal lsIndex As Integer, ByVal tList As List(Of ClassTerminalLoginInfo)) As List(Of ClassTerminalLoginInfo)
        SyncLock Me.ledServerList
            Try
                Dim re As New List(Of ClassTerminalLoginInfo)
                For Each t As ClassTerminalLoginInfo In tList
                    If Me.ledServerList.Item(lsIndex).GetTerminalByTid(t.terminalID) IsNot Nothing Then
                        re.Add(t)
                    End If
                Next
                Return re
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOnlineTerminalListByItcp")
            End Try
            Return Nothing
        End SyncLock
    End Function

    ''' <summary>
    ''' Applies the same filter as GetOnlineTerminalListByItcp, with the same Nothing-on-failure
    ''' result.
    ''' </summary>
    Public Function GetAccOnTerminalListByItcp(ByVal lsIndex As Integer, ByVal tList As List(Of ClassTerminalLoginInfo)) As List(Of ClassTerminalLoginInfo)
        SyncLock Me.ledServerList
            Try
                Dim re As New List(Of ClassTerminalLoginInfo)
                For Each t As ClassTerminalLoginInfo In tList
                    If Me.ledServerList.Item(lsIndex).GetTerminalByTid(t.terminalID) IsNot Nothing Then
                        re.Add(t)
                    End If
                Next
                Return re
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAccOnTerminalListByItcp")
            End Try
            Return Nothing
        End SyncLock
    End Function
    ''' <summary>
    ''' The first server holding tid supplies the vehicle used to build the message.
    ''' SendBytesToLedServer then delivers that one message to every server whose list holds tid,
    ''' and Exit For stops it being built and sent again for later matches.
    ''' </summary>
    Public Sub SendVehicleChangeStateToLedServer(ByVal ledXmlManager As ClassLedXml, ByVal writeFile As Boolean, ByVal tid As String, ByVal isOnLine As Boolean, ByVal trackTid As String)
        SyncLock Me.ledServerList
            Try
                For Each ls As ClassLedServer In Me.ledServerList
                    Dim v As ClassVehicleInfo = ls.GetTerminalByTid(tid)
                    If Not v Is Nothing Then
                        SendBytesToLedServer(Me.ledServerList, ledXmlManager.CreateCHANGEOFSTATE_INFO(v.TerminalID, isOnLine), writeFile, tid, trackTid)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendVehicleChangeStateToLedServer")
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Same flow as SendVehicleChangeStateToLedServer, but the message is built from the whole
    ''' vehicle object.
    ''' </summary>
    Public Sub SendVehicleChangeStateExToLedServer(ByVal ledXmlManager As ClassLedXml, ByVal writeFile As Boolean, ByVal tid As String, ByVal isOnLine As Boolean, ByVal trackTid As String)
        SyncLock Me.ledServerList
            Try
                For Each ls As ClassLedServer In Me.ledServerList
                    Dim v As ClassVehicleInfo = ls.GetTerminalByTid(tid)
                    If Not v Is Nothing Then
                        SendBytesToLedServer(Me.ledServerList, ledXmlManager.CreateCHANGEOFSTATE_INFOEx(v, isOnLine), writeFile, tid, trackTid)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendVehicleChangeStateExToLedServer")
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Same flow, wrapping the payload b for the terminal into one message sent to every server
    ''' that follows it.
    ''' </summary>
    Public Sub SendDownLoadDataToLedServer(ByVal ledXmlManager As ClassLedXml, ByVal tid As String, ByVal writeFile As Boolean, ByVal b() As Byte, ByVal trackTid As String)

        SyncLock Me.ledServerList
            Try
                For Each ls As ClassLedServer In Me.ledServerList
                    Dim v As ClassVehicleInfo = ls.GetTerminalByTid(tid)
                    If Not v Is Nothing Then
                        SendBytesToLedServer(Me.ledServerList, ledXmlManager.CreateLedDownLoadDataToLedServer(v.TerminalID, b), writeFile, tid, trackTid)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendDownLoadDataToLedServer")
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Locks the registry even when lslist is another list, so sends never overlap the sweep or
    ''' registry changes.
    ''' </summary>
    Public Sub SendBytesToLedServer(ByVal lslist As List(Of ClassLedServer), ByVal b() As Byte, ByVal writeLog As Boolean, ByVal tid As String, ByVal trackTid As String)

        SyncLock Me.ledServerList
            Try

                For Each lsl As ClassLedServer In lslist

                    ' Trace entries are written only when writeLog is set and tid is the terminal
                    ' being traced; this first entry is written per server, before the membership
                    ' check.
                    If writeLog And tid = trackTid Then ClassMyLog.WriteEntry(String.Format("准备{1}send data to LED发布:{0}", BitConverter.ToString(b), tid))
                    If Not lsl.GetTerminalByTid(tid) Is Nothing Then
                        ' A failed send to one server is logged and the loop continues with the
                        ' rest.
                        Try
                            lsl.ItcpLed.Send(b)
                            If writeLog And tid = trackTid Then ClassMyLog.WriteEntry(String.Format("{1}send data to LED发布:{0}", BitConverter.ToString(b), tid))
                        Catch sendEx As Exception
                            ClassMyLog.WriteException(sendEx, TraceEventType.Critical, "SendBytesToLedServer4")
                        End Try
                    End If
                Next

            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendBytesToLedServer4")
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Handlers run synchronously on the calling thread; an exception from a handler is logged here
    ''' rather than passed to the caller.
    ''' </summary>
    Public Sub SendByteToLed(ByVal tid As String, ByVal sendInfoByte() As Byte, ByVal t As ClassTerminalLoginInfo, ByVal ledServer As ClassTcpServer, ByVal writeLog As Boolean)
        Try
            RaiseEvent needSendDataToTerminal(tid, sendInfoByte, ledServer, writeLog, t)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendByteToLed")
        End Try
    End Sub

    ''' <summary>
    ''' Fixed frame, built as a new array on each call, so a caller may change its copy freely.
    ''' </summary>
    Public Function GetSendLedAlertToLed() As Byte()
        Return New Byte() {126, 67, 0, 11, 0, 0, 65, 76, 65, 82, 0, 5, 245, 68, 126}
    End Function
    Public Function GetSendLedCancelAlertToLed() As Byte()
        Return New Byte() {126, 67, 0, 9, 0, 0, 85, 65, 76, 77, 107, 122, 126}
    End Function

    ''' <summary>
    ''' Cuts b at the first marker found, raises FoundSplit for the part before the split and
    ''' recurses on the rest. When no marker is found, the whole buffer, even an empty one, is
    ''' raised as the last frame.
    ''' </summary>
    Public Sub GetSplit(ByVal b() As Byte, ByVal tid As String, ByVal splitType As EnumLedSplitType)
        Try
            Dim index As Integer
            Select Case splitType
                Case EnumLedSplitType._7E
                    index = FindSplit7E(b)
                    If index <> -1 Then
                        ' Array bound index gives index+1 bytes, so the frame ends with the first
                        ' of the two marker bytes and the rest begins with the second. For b = 7E
                        ' 01 7E 7E 02 7E, index is 2, so 7E 01 7E is raised and 7E 02 7E is
                        ' searched again; it holds no pair and is raised whole.
                        Dim temp(index) As Byte
                        Array.Copy(b, 0, temp, 0, temp.Length)
                        RaiseEvent FoundSplit(tid, temp)
                        Array.Resize(temp, b.Length - temp.Length)
                        Array.Copy(b, index + 1, temp, 0, temp.Length)
                        GetSplit(temp, tid, splitType)
                    Else
                        RaiseEvent FoundSplit(tid, b)
                    End If
                Case EnumLedSplitType._24
                    index = FindSplit24(b)
                    If index <> -1 Then
                        ' Bound index+1 gives index+2 bytes, so the frame keeps the first two
                        ' marker bytes and the rest starts with the last two. With the marker at
                        ' index 2 in an 8-byte buffer, bytes 0-3 are raised and bytes 4-7 are
                        ' searched again.
                        Dim temp(index + 1) As Byte
                        Array.Copy(b, 0, temp, 0, temp.Length)
                        RaiseEvent FoundSplit(tid, temp)

                        Array.Resize(temp, b.Length - temp.Length)
                        Array.Copy(b, index + 2, temp, 0, temp.Length)
                        GetSplit(temp, tid, splitType)
                    Else
                        RaiseEvent FoundSplit(tid, b)
                    End If

            End Select
        Catch ex As Exception
            ' The log includes the stack and a hex dump of the buffer being split.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSplit_ledserver" & ex.StackTrace & BitConverter.ToString(b))
        End Try
    End Sub
    ''' <summary>
    ''' Returns the start of the first four-byte marker, or -1; the loop bound keeps i+3 in range
    ''' and skips buffers shorter than four bytes.
    ''' </summary>
    Private Function FindSplit24(ByVal b() As Byte) As Integer
        Try
            For i As Integer = 0 To b.Length - 4
                If b(i) = &H26 And b(i + 1) = &H26 And b(i + 2) = &H24 And b(i + 3) = &H24 Then
                    Return i
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FindSplit")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns the position of the first two consecutive 7E bytes, or -1 when there is no pair or
    ''' fewer than two bytes.
    ''' </summary>
    Private Function FindSplit7E(ByVal b() As Byte) As Integer
        Try
            For i As Integer = 0 To b.Length - 2
                If b(i) = &H7E And b(i + 1) = &H7E Then
                    Return i
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FindSplit")
        End Try
        Return -1
    End Function
End Class
''' <summary>
''' Holds one connected LED server: its connection, account, followed terminals and the time of its
''' last event.
''' </summary>
Public Class ClassLedServer

    Private itcpLedValue As TITCP

    Public Sub New()
        ' Starting LastEventTime at creation gives a new entry the full grace period before the
        ' manager's sweep can drop it.
        Me.LastEventTime = Now
    End Sub
    Public Property ItcpLed() As TITCP
        Get
            Return itcpLedValue
        End Get
        Set(ByVal value As TITCP)
            itcpLedValue = value
        End Set
    End Property
    ''' <summary>
    ''' Initialised so UserInfo lookups on a new entry do not hit Nothing.
    ''' </summary>
    Private userInfoValue As New ClassUserInfo
    Public Property UserInfo() As ClassUserInfo
        Get
            Return userInfoValue
        End Get
        Set(ByVal value As ClassUserInfo)
            userInfoValue = value
        End Set
    End Property

    ''' <summary>
    ''' Starts empty; the manager adds and removes vehicles here under its own lock on the registry,
    ''' not on this list.
    ''' </summary>
    Private terminalListValue As New List(Of ClassVehicleInfo)
    Public Property TerminalList() As List(Of ClassVehicleInfo)
        Get
            Return terminalListValue
        End Get
        Set(ByVal value As List(Of ClassVehicleInfo))
            terminalListValue = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the first vehicle with an equal TerminalID, or Nothing; takes no lock of its own.
    ''' </summary>
    Public Function GetTerminalByTid(ByVal tid As String) As ClassVehicleInfo
        Try
            For Each t As ClassVehicleInfo In Me.TerminalList
                If t.TerminalID = tid Then
                    Return t
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTerminalByTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same search, keyed on VehicleNO.
    ''' </summary>
    Public Function GetTerminalByVno(ByVal vno As String) As ClassVehicleInfo
        Try
            For Each t As ClassVehicleInfo In Me.TerminalList
                If t.VehicleNO = vno Then
                    Return t
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTerminalByVno")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Read by the manager's timer sweep and refreshed through UpdateLastTime.
    ''' </summary>
    Private lastEventTimeValue As Date
    Public Property LastEventTime() As Date
        Get
            Return lastEventTimeValue
        End Get
        Set(ByVal value As Date)
            lastEventTimeValue = value
        End Set
    End Property

End Class
