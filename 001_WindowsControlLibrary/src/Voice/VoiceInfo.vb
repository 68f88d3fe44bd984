' Describes a recorded voice clip and keeps a resend cache for outgoing voice commands.
' ClassTaxiVoice carries a device id, channel, start and end times and the clip bytes.
' ClassTaxiVoiceSendCache stores outgoing packets in a synchronized Hashtable keyed by (tid,
' command byte). Add inserts a packet and starts a 2-second timer. On each tick, the timer resends
' every entry 6 seconds old or less over its TITCP connection and drops older entries. Remove
' deletes an entry by the same key. Both Remove and the tick stop the timer once the cache is
' empty, and the next Add starts it again.
Imports System.Timers
Imports System.Text
Imports CommonDll

Namespace Voice
''' <summary>
''' Plain data holder for one voice record. Its only logic is the constructor default for Data.
''' </summary>
Public Class ClassTaxiVoice
    Private idValue As Integer
    Public Property Id() As Integer
        Get
            Return idValue
        End Get
        Set(value As Integer)
            idValue = value
        End Set
    End Property

    Dim userIDValue As String
    Public Property UserID() As String
        Get
            Return userIDValue
        End Get
        Set(value As String)
            userIDValue = value
        End Set
    End Property
    ''' <summary>
    ''' 设备id
    ''' </summary>
    Dim tidValue As String
    Public Property Tid() As String
        Get
            Return tidValue
        End Get
        Set(value As String)
            tidValue = value
        End Set
    End Property
    ''' <summary>
    ''' 通道标识,下标1
    ''' </summary>
    Dim channelIdValue As Byte
    Public Property channelId() As Byte
        Get
            Return channelIdValue
        End Get
        Set(value As Byte)
            channelIdValue = value
        End Set
    End Property
    ''' <summary>
    ''' 开始时间
    ''' </summary>
    Dim startTimeValue As DateTime = Now
    Public Property startTime() As DateTime
        Get
            Return startTimeValue
        End Get
        Set(ByVal value As DateTime)
            startTimeValue = value
        End Set
    End Property
    ''' <summary>
    ''' 终止时间
    ''' </summary>
    Dim endTimeValue As DateTime = Now
    Public Property EndTime() As DateTime
        Get
            Return endTimeValue
        End Get
        Set(ByVal value As DateTime)
            endTimeValue = value
        End Set
    End Property
    ''' <summary>
    ''' 语音文件体
    ''' </summary>
    Dim dataValue() As Byte
    Public Property Data() As Byte()
        Get
            Return dataValue
        End Get
        Set(ByVal value() As Byte)
            dataValue = value
        End Set
    End Property

    ''' <summary>
    ''' 对应的代码
    ''' </summary>
    Dim vnoValue As String
    Public Property vno() As String
        Get
            Return vnoValue
        End Get
        Set(value As String)
            vnoValue = value
        End Set
    End Property

    ''' <summary>
    ''' Data starts as an empty array rather than Nothing, so callers can read its Length without a
    ''' null check.
    ''' </summary>
    Sub New()
        Data = New Byte() {}
    End Sub
End Class

''' <summary>
''' Each entry is keyed by KeyValuePair(tid, command as Byte). That structure compares by value, so
''' only one pending packet per device and command can exist at a time.
''' </summary>
<Serializable> Public Class ClassTaxiVoiceSendCache
    ''' <summary>
    ''' 缓冲池
    ''' </summary>
    Dim sendCache As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' 是否记录日志
    ''' </summary>
    Dim isWriteLog As Boolean
    ''' <summary>
    ''' 检查池子是否有消息过期
    ''' </summary>
    WithEvents checkTimer As New Timers.Timer
    ''' <summary>
    ''' The Integer count is returned through an implicit conversion to String.
    ''' </summary>
    Public Function GetCount() As String
        Return sendCache.Count
    End Function

    ''' <summary>
    ''' Enumeration is wrapped in SyncRoot because Hashtable.Synchronized guards single operations
    ''' only. Without the lock, a concurrent tick could change the table mid-loop. Entries are
    ''' concatenated with no separator between them.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As StringBuilder = New StringBuilder()
        SyncLock sendCache.SyncRoot
            For Each cache As ClassTaxiVoiceSendCacheBase In sendCache.Values
                sb.Append(cache.ToString())
            Next
        End SyncLock
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Returns the first value Hashtable enumeration yields. Hashtable order is not insertion
    ''' order, so this entry is not necessarily the oldest. Returns Nothing when the cache is empty
    ''' or when enumeration throws, for example because another thread changed the table.
    ''' </summary>
    Function GetHeadCache() As ClassTaxiVoiceSendCacheBase
        Try
            If sendCache.Count > 0 Then
                For Each cache As ClassTaxiVoiceSendCacheBase In sendCache.Values
                    Return cache
                Next
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceSendCache_GetHeadCache")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' If the (tid, cmd) key already exists, the new bytes and callID are dropped and the original
    ''' SendTime is kept. For example, two Adds for the same device and command 3 seconds apart
    ''' leave one entry that still expires about 6 seconds after the first Add. The timer is started
    ''' in both cases.
    ''' </summary>
    Public Sub Add(ByVal sendBytes() As Byte, ByVal cmd As EnumVoiceCmd, ByVal tid As String, ByVal itcp As NetLibrary.TITCP, ByVal callID As UInt16)
        Try
            If Not sendCache.ContainsKey(New KeyValuePair(Of String, Byte)(tid, cmd)) Then
                Dim cache As New ClassTaxiVoiceSendCacheBase
                cache.MsgID = cmd
                cache.SendBytes = sendBytes
                cache.SendTime = Now
                cache.Tid = tid
                cache.Itcp = itcp
                cache.callID = callID
                sendCache.Add(New KeyValuePair(Of String, Byte)(tid, cmd), cache)
            End If
            checkTimer.Start()
            If isWriteLog Then
                ClassMyLog.WriteEntry(String.Format("添加数据缓存,给{0},msgID:{1},data:{2},callID:{3}", tid, [Enum].GetName(GetType(EnumVoiceCmd), cmd), BitConverter.ToString(sendBytes), callID))
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceSendCache_Add")
        End Try
    End Sub

    ''' <summary>
    ''' 取出序列号也对应的报文
    ''' </summary>
    Public Function GetBySerialNo(ByVal key As KeyValuePair(Of String, Byte)) As ClassTaxiVoiceSendCacheBase
        ' The key must be built from the same tid and the command's byte value used in Add.
        ' Returns Nothing when no such entry is pending.
        If sendCache.ContainsKey(key) Then
            Return CType(sendCache(key), ClassTaxiVoiceSendCacheBase)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' 移除流水号
    ''' </summary>
    Public Function Remove(ByVal cmd As EnumVoiceCmd, ByVal simCard As String) As Boolean
        ' Returns True whenever an entry was removed and False when the key was not found. The
        ' logged serial number is always 0.
        Dim key As New KeyValuePair(Of String, Byte)(simCard, cmd)
        If sendCache.ContainsKey(key) Then
            Dim cache As ClassTaxiVoiceSendCacheBase = sendCache(key)
            sendCache.Remove(key)
            ' checkTimer_Elapsed also stops the timer when expiring entries empties the
            ' cache.
            If sendCache.Count = 0 Then
                checkTimer.Stop()
                If isWriteLog Then
                    ClassMyLog.WriteEntry("停止循环检查,callID:" & cache.callID)
                End If
                Return True
            Else
                Return True
            End If
        Else
            If isWriteLog Then
                ClassMyLog.WriteEntry(String.Format("没有得到流水 ---simCard:{0}, serialNo:{1}, msgId:{2},msgName:{3}", simCard, 0, cmd, [Enum].GetName(GetType(EnumVoiceCmd), cmd)))
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' The timer fires every 2000 ms and repeats, because System.Timers.Timer's AutoReset defaults
    ''' to True. It stays idle until the first Add.
    ''' </summary>
    Sub New(ByVal isWrite As Boolean)
        checkTimer.Interval = 2000
        isWriteLog = isWrite
    End Sub

    '检查已过期消息
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        ' Each tick runs under the cache lock. Entries more than 6 whole seconds old are collected
        ' for removal, and all others are resent if their connection is up. For example, an entry
        ' added just as the timer starts is resent at about 2, 4 and 6 seconds and removed at the
        ' 8-second tick, because DateDiff at 6 seconds is not greater than 6. Any exception is
        ' logged and ends the pass early. Entries not yet handled wait for the next tick.
        Try
            Dim sendCacheTemp As Hashtable = Hashtable.Synchronized(New Hashtable)
            SyncLock sendCache.SyncRoot
                Dim cacheEntry = sendCache.GetEnumerator()
                Dim removeList As New List(Of ClassTaxiVoiceSendCacheBase)
                Do While cacheEntry.MoveNext
                    If Not cacheEntry.Current Is Nothing Then
                        Dim entry As DictionaryEntry = cacheEntry.Current
                        ' Inside this block, the name sendCache refers to the current entry and
                        ' hides the Hashtable field. Once the block ends, the name refers to the
                        ' Hashtable again, which the removal loop below relies on.
                        Dim sendCache As ClassTaxiVoiceSendCacheBase = entry.Value
                        If DateDiff(DateInterval.Second, sendCache.SendTime, Now) > 6 Then '大于6秒钟清除
                            removeList.Add(sendCache)
                            If isWriteLog Then
                                ClassMyLog.WriteEntry(String.Format("移去数据缓存,给{0},msgID:{1},data:{2}", sendCache.Tid, [Enum].GetName(GetType(EnumVoiceCmd), sendCache.MsgID), BitConverter.ToString(sendCache.SendBytes)))
                            End If
                        Else
                            '重发
                            If sendCache.Itcp IsNot Nothing AndAlso sendCache.Itcp.Connected Then
                                ' An entry whose Itcp is Nothing or disconnected is not resent. It
                                ' stays in the cache until it expires.
                                sendCache.Itcp.Send(sendCache.SendBytes)
                                If isWriteLog Then
                                    ClassMyLog.WriteEntry(String.Format("重发数据给{0},msgID:{1},data:{2}", sendCache.Tid, [Enum].GetName(GetType(EnumVoiceCmd), sendCache.MsgID), BitConverter.ToString(sendCache.SendBytes)))
                                End If
                            End If
                        End If
                    End If
                Loop
                ' Removal waits until enumeration has finished, because changing a Hashtable while
                ' enumerating it invalidates the enumerator.
                For Each cacheBase In removeList
                    sendCache.Remove(New KeyValuePair(Of String, Byte)(cacheBase.Tid, cacheBase.MsgID))
                Next
                ' Stopping the timer on an empty cache prevents idle ticks. The next Add starts it
                ' again.
                If sendCache.Count = 0 Then
                    checkTimer.Stop()
                End If
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGbSendBytes_checkTimer_Elapsed")
        End Try
    End Sub

End Class
End Namespace
