' Buffers parsed media packets at three levels and releases them in sequence order about once a
' second. ClassRtpCacheManager keeps one ClassRtpTerminalCache per simCard. Each terminal keeps
' one ClassRtpChannelCache per logical channel. Each channel cache sorts its packets by packetSeq
' until its timer moves them into an output queue. The recRtpEvent raised by a channel cache is
' re-raised unchanged by its terminal and then by the manager. A listener on the manager therefore
' receives every channel's batches along with the sim card, the channel and that cache's flag.
Imports CommonDll
Imports WindowsControlLibrary.GBPlatform

Namespace RTP

''' <summary>
''' 实时视频效果不好，不知道是否是卡的问题(239服务器上面)，暂时改成单帧单发，但是连续输出的办法
''' </summary>
''' <remarks></remarks>
Public Class ClassRtpCacheManager
    ''' <summary>
    ''' Subscribers receive the channel cache itself as sender, together with its output queue,
    ''' which is the same instance on every batch.
    ''' </summary>
    Public Event recRtpEvent(ByVal sender As Object, ByVal outPut As Queue(Of ClassRTPGB), ByVal simCard As String, ByVal channel As EnumGBAVLogicalChannelID, ByVal flag As String)
    ''' <summary>
    ''' Keyed by simCard, and each value is a ClassRtpTerminalCache.
    ''' </summary>
    Private rtpTerminalHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Public Sub Add(ByVal rtp As ClassRTPGB)
        ' On the first packet for a sim card, this creates a terminal, adds the packet, and chains
        ' the terminal's recRtpEvent to this manager before storing it.
        Dim rtpTerminalChche As ClassRtpTerminalCache = rtpTerminalHash.Item(rtp.simCard)
        If rtpTerminalChche Is Nothing Then
            ' The channel given here only labels the terminal; the split by channel happens inside
            ' the terminal's Add.
            rtpTerminalChche = New ClassRtpTerminalCache(rtp.simCard, rtp.logicalChannelID)
            rtpTerminalChche.Add(rtp)
            AddHandler rtpTerminalChche.recRtpEvent, AddressOf BatchRecRtpEvent
            rtpTerminalHash.Add(rtp.simCard, rtpTerminalChche)
        Else
            rtpTerminalChche.Add(rtp)
            rtpTerminalHash.Item(rtp.simCard) = rtpTerminalChche
        End If
    End Sub
    ''' <summary>
    ''' Drops the whole terminal together with all its channel caches, and a missing key is ignored.
    ''' </summary>
    Public Sub Remove(ByVal simCard As String)
        If rtpTerminalHash.ContainsKey(simCard) Then
            rtpTerminalHash.Remove(simCard)
        End If
    End Sub
    ''' <summary>
    ''' Drops only that channel's cache, and the enum is passed to the terminal's Byte-keyed Remove.
    ''' </summary>
    Public Sub Remove(ByVal simCard As String, ByVal channel As EnumGBAVLogicalChannelID)
        Dim rtpTerminalChche As ClassRtpTerminalCache = rtpTerminalHash.Item(simCard)
        If Not rtpTerminalChche Is Nothing Then
            rtpTerminalChche.Remove(channel)
        End If
    End Sub

    ''' <summary>
    ''' Writes each sim card key followed by its channel summaries.
    ''' </summary>
    Public Function GetMemInfo() As String
        Dim sb As New Text.StringBuilder
        Dim objEnum As IEnumerator = rtpTerminalHash.Keys.GetEnumerator
        Do While objEnum.MoveNext
            Dim key As String = objEnum.Current
            sb.AppendLine(String.Format("终端:{0}", key))
            Dim rtpTerminalChche As ClassRtpTerminalCache = rtpTerminalHash.Item(key)
            If Not rtpTerminalChche Is Nothing Then
                sb.AppendLine(rtpTerminalChche.GetMemInfo)
            End If
        Loop
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Relays a terminal's batch unchanged, keeping the original channel cache as sender.
    ''' </summary>
    Public Sub BatchRecRtpEvent(ByVal sender As Object, ByVal queue As Queue(Of ClassRTPGB), ByVal simCard As String, ByVal channel As EnumGBAVLogicalChannelID, ByVal flag As String)
        RaiseEvent recRtpEvent(sender, queue, simCard, channel, flag)
    End Sub
End Class

Public Class ClassRtpTerminalCache
    ''' <summary>
    ''' Keyed by the channel id as a Byte, and each value is a ClassRtpChannelCache.
    ''' </summary>
    Private rtpChannelCache As Hashtable = Hashtable.Synchronized(New Hashtable)
    Public Property simCard As String = ""
    Public Property channel As EnumGBAVLogicalChannelID
    Public Sub New(ByVal simCard As String, ByVal channel As EnumGBAVLogicalChannelID)
        Me.simCard = simCard
        Me.channel = channel
    End Sub
    Public Function GetMemInfo() As String
        Dim sb As New Text.StringBuilder
        Dim objEnum As IEnumerator = rtpChannelCache.Keys.GetEnumerator
        Do While objEnum.MoveNext
            ' Keys are boxed Bytes, which matches how Add stores them.
            Dim key As Byte = objEnum.Current
            sb.AppendLine(String.Format("通道:{0}", key))
            Dim rtpChanElCache As ClassRtpChannelCache = rtpChannelCache.Item(key)
            If Not rtpChanElCache Is Nothing Then
                sb.AppendLine(rtpChanElCache.GetMemInfo)
            End If
        Loop
        Return sb.ToString
    End Function
    Public Sub Add(ByVal rtp As ClassRTPGB)
        Try
            ' The conversion matters because a boxed enum and a boxed Byte with the same number
            ' are different Hashtable keys.
            Dim channelKey As Byte = rtp.logicalChannelID
            Dim rtpChanElCache As ClassRtpChannelCache = rtpChannelCache.Item(channelKey)
            If rtpChanElCache Is Nothing Then
                rtpChanElCache = New ClassRtpChannelCache(rtp.simCard, rtp.logicalChannelID)
                rtpChanElCache.Add(rtp)
                ' Chains the channel's event to this terminal so that its batches bubble up to the
                ' manager.
                AddHandler rtpChanElCache.recRtpEvent, AddressOf BatchRecRtpEvent
                rtpChannelCache.Add(channelKey, rtpChanElCache)
            Else
                rtpChanElCache.Add(rtp)
                rtpChannelCache.Item(channelKey) = rtpChanElCache
            End If
        Catch ex As Exception
            ' Any failure is logged, and the packet is not cached.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRtpTerminalCache_ add")
        End Try
    End Sub
    Public Sub Remove(ByVal c As Byte)
        Try
            ' Hashtable.Remove does nothing for an absent key, so no existence check is needed
            ' here.
            rtpChannelCache.Remove(c)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRtpTerminalCache_ Remove")
        End Try
    End Sub
    Public Sub BatchRecRtpEvent(ByVal sender As Object, ByVal queue As Queue(Of ClassRTPGB), ByVal simCard As String, ByVal channel As EnumGBAVLogicalChannelID, ByVal flag As String)
        RaiseEvent recRtpEvent(sender, queue, simCard, channel, flag)
    End Sub
    Public Event recRtpEvent(ByVal sender As Object, ByVal outPut As Queue(Of ClassRTPGB), ByVal simCard As String, ByVal channel As EnumGBAVLogicalChannelID, ByVal flag As String)
End Class

Public Class ClassRtpChannelCache
    ''' <summary>
    ''' Drained packets accumulate here across ticks. Every event receives this same instance, and
    ''' packets leave it only when a handler dequeues them.
    ''' </summary>
    Private outPutRTPQueue As Queue(Of ClassRTPGB) = New Queue(Of ClassRTPGB)
    ''' <summary>
    ''' Keyed by packetSeq, so packets leave in ascending numeric order. A batch spanning the wrap,
    ''' such as 65534, 65535, 0, 1, is emitted from its first number after the gap, keeping that order.
    ''' </summary>
    Private recRTPList As SortedDictionary(Of UInt16, ClassRTPGB) = New SortedDictionary(Of UInt16, ClassRTPGB)
    ''' <summary>
    ''' Guards recRTPList and outPutRTPQueue between callers of Add and Remove and the timer, which
    ''' fires on a thread-pool thread.
    ''' </summary>
    Private ReadOnly rtpLock As New Object
    ''' <summary>
    ''' Fires about every 1000 ms. It stops itself when the list is empty, and Add restarts it.
    ''' </summary>
    Private WithEvents checkTimer As Timers.Timer = New Timers.Timer(1000)
    Public Function GetMemInfo() As String
        Return String.Format("接收缓冲:{0}条,输出缓冲:{1}条", recRTPList.Count, outPutRTPQueue.Count)
    End Function
    Property simCard As String = ""
    Property channel As EnumGBAVLogicalChannelID
    Property flags As String = ""
    Public Sub New(ByVal simCard As String, ByVal channel As EnumGBAVLogicalChannelID)
        Me.simCard = simCard
        Me.channel = channel
        ' A random five-character tag, fixed for each instance and sent with every batch.
        ' Listeners can use it to tell apart caches created for the same sim card and channel.
        flags = NetLibrary.ModuleRandom.GenerateRandomString(5)
        checkTimer.Start()
    End Sub
    Public Sub Add(ByVal rtp As ClassRTPGB)
        SyncLock rtpLock
            ' A duplicate packetSeq keeps the packet already stored and discards the new one.
            If recRTPList.ContainsKey(rtp.packetSeq) = True Then

            Else
                recRTPList.Add(rtp.packetSeq, rtp)
                ' Restarts the timer if an earlier tick stopped it because the list was empty.
                If checkTimer.Enabled = False Then checkTimer.Enabled = True
            End If
        End SyncLock
    End Sub
    Public Sub Remove(ByVal rtp As ClassRTPGB)
        SyncLock rtpLock
            If recRTPList.ContainsKey(rtp.packetSeq) = True Then
                recRTPList.Remove(rtp.packetSeq)
            End If
        End SyncLock
    End Sub
    Public Sub Remove(ByVal seq As UInt16)
        SyncLock rtpLock
            If recRTPList.ContainsKey(seq) = True Then
                recRTPList.Remove(seq)
            End If
        End SyncLock
    End Sub
    Public Sub RemoveAll()
        SyncLock rtpLock
            ' Replacing the dictionary discards every buffered packet, but the output queue is
            ' left untouched.
            recRTPList = New SortedDictionary(Of UInt16, ClassRTPGB)
        End SyncLock
    End Sub
    Private Sub checkTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            SyncLock rtpLock
                If recRTPList.Count = 0 Then
                    ' The next Add re-enables the timer.
                    checkTimer.Stop()
                Else
                    ' The keys are copied first so the dictionary is not modified while it is
                    ' being enumerated.
                    Dim objEnum As IEnumerator = recRTPList.GetEnumerator
                    Dim seqList As New List(Of UInt16)
                    Dim kv As KeyValuePair(Of UInt16, ClassRTPGB)
                    Do While objEnum.MoveNext
                        kv = objEnum.Current
                        seqList.Add(kv.Key)
                    Loop
                    ' A batch spanning the 16-bit wrap starts at its first number in the upper half.
                    Dim startIndex As Integer = 0
                    ' When the first and last keys are more than half the 16-bit range apart, the
                    ' batch is treated as spanning the wrap. For example, keys 3, 40000 and 65535
                    ' differ by 65532, so startIndex becomes 1. FindIndex always succeeds in that
                    ' case, because the last key then exceeds 32768.
                    If CInt(seqList(seqList.Count - 1)) - CInt(seqList(0)) > 32768 Then
                        startIndex = seqList.FindIndex(Function(s) s >= 32768)
                    End If
                    For i As Integer = 0 To seqList.Count - 1
                        ' Mod wraps the index so each key is enqueued once. The example above
                        ' yields 40000, 65535, 3, while keys 10, 20, 30 keep their order.
                        outPutRTPQueue.Enqueue(recRTPList.Item(seqList((startIndex + i) Mod seqList.Count)))
                    Next
                    ' Every drained key is removed, so each packet is sent to the queue only once.
                    For Each seq In seqList
                        Try
                            If recRTPList.ContainsKey(seq) = True Then recRTPList.Remove(seq)
                        Catch ex As Exception
                            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "checkTimer_Elapsed_ remove")
                        End Try
                    Next
                    ' Handlers run while rtpLock is held, so Add and Remove on this channel block
                    ' until they return.
                    RaiseEvent recRtpEvent(Me, outPutRTPQueue, simCard, channel, flags)
                End If
            End SyncLock
        Catch ex As Exception
            ' A failure is logged and the timer is not stopped, so the next tick works with
            ' whatever is still in the list.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "checkTimer_Elapsed")
        End Try

    End Sub

    Public Event recRtpEvent(ByVal sender As Object, ByVal outPut As Queue(Of ClassRTPGB), ByVal simCard As String, ByVal channel As EnumGBAVLogicalChannelID, ByVal flag As String)
End Class
End Namespace
