' Keeps string-keyed collections of T behind InterfaceHashtableManager: ClassHashtableHelper and
' ClassHashtableHelperWithTimer wrap a ConcurrentDictionary, and ClassHashTableHelperHash wraps a
' synchronized Hashtable. Add and Update insert or overwrite under a lock on the map, GetValue and
' the Get* methods read it, and Save/Load write or replace the whole map through shared file
' helpers. The two timer classes stamp lastChangeDate on every write. When built with True, a
' one-second timer waits for more than 10 seconds without writes, then logs, stops itself and
' raises InitOk. A later write restarts the timer, so InitOk can be raised again after each new
' burst of writes.
Imports System.Collections.Concurrent
''' <summary>
''' 自定义类型的thread安全的集合类, 封装成一个类, 类型为 ConcurrentDictionary(Of String, T)
''' </summary>
<Serializable> _
Public Class ClassHashtableHelper(Of T)
    Implements InterfaceHashtableManager(Of T)
    '初始化完成事件
    Public Event InitOk()
    Public Property tag As String = ""
    Public Sub New()
    End Sub


    ''' <summary>
    ''' All SyncLock blocks in this class lock this dictionary instance itself; Load and GetValue
    ''' may replace it with a new instance, after which later callers lock the new one.
    ''' </summary>
    Public Property ht As New ConcurrentDictionary(Of String, T)

    ''' <summary>
    ''' Deep copy of the whole helper, made while holding the lock on ht so Add and Update, which
    ''' lock the same object, wait until it finishes; Remove and Clear take no lock.
    ''' </summary>
    Public Function GetCopy() As ClassHashtableHelper(Of T)
        SyncLock ht
            Dim copy As ClassHashtableHelper(Of T) = DeepCopyByReflect(Of ClassHashtableHelper(Of T))(Me, "")
            Return copy
        End SyncLock
    End Function

    ''' <summary>
    ''' Upsert that returns True when the value was stored, and False for a Nothing key or a failed
    ''' compare. Any exception is logged and returns False. Unlike Add it accepts a Nothing value.
    ''' </summary>
    Public Function Update(key As String, t As T) As Boolean
        Try
            If key Is Nothing Then
                Return False
            End If
            SyncLock ht
                Dim o As T
                ' Read-then-write: TryUpdate replaces the value only if it still equals o, so it
                ' returns False when the entry changed or vanished in between (Remove and Clear do
                ' not take this lock); a missing key goes to TryAdd, which returns False if the
                ' key appeared meanwhile.
                Dim flag As Boolean = ht.TryGetValue(key, o)
                If flag Then
                    flag = ht.TryUpdate(key, t, o)
                Else
                    flag = ht.TryAdd(key, t)
                End If
                Return flag
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassHashTableHelper_ Update")
        End Try
        Return False
    End Function

    Public Function GetCount() As Integer
        Return ht.Count
    End Function

    Public Function GetKeys() As List(Of String)
        ' ConcurrentDictionary.Keys returns a snapshot, so no lock is needed and the returned list
        ' does not follow later changes.
        Dim col As ICollection(Of String) = ht.Keys
        Return col.ToList()
    End Function

    Public Function GetList() As List(Of T)
        Try
            SyncLock ht
                ' ToList copies the pairs first, so the result is a standalone snapshot; on any
                ' exception Nothing is returned, not an empty list.
                Dim _list As List(Of KeyValuePair(Of String, T)) = ht.ToList
                Dim retl As List(Of T) = New List(Of T)
                For Each kvp In _list
                    retl.Add(kvp.Value)
                Next
                Return retl
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassHashTableHelper_ GetList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The ConcurrentDictionary enumerator does not throw if the map changes during enumeration,
    ''' but it is not a snapshot and may or may not show those changes.
    ''' </summary>
    Public Function GetIe() As IEnumerator(Of KeyValuePair(Of String, T))
        Return ht.GetEnumerator()
    End Function


    ''' <summary>
    ''' Same upsert as Update, but it also rejects a Nothing value and a Nothing map, logging each
    ''' case before returning False.
    ''' </summary>
    Public Function Add(key As String, t As T, Optional maxLen As Integer = 0) As Boolean Implements InterfaceHashtableManager(Of T).Add

        Try
            If key Is Nothing Then
                ClassMyLog.WriteEntry("err hashtable k is nothing")
                Return False
            End If
            If t Is Nothing Then
                ClassMyLog.WriteEntry("err hashtable t is nothing")
                Return False
            End If
            If ht Is Nothing Then
                ClassMyLog.WriteEntry("err hashtable ht is nothing")
                Return False
            End If
            SyncLock ht
                Dim o As T
                Dim flag As Boolean = ht.TryGetValue(key, o)
                If flag Then
                    flag = ht.TryUpdate(key, t, o)
                Else
                    flag = ht.TryAdd(key, t)
                End If
                Return flag
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassHashTableHelper_add")
        End Try
        Return False
    End Function

    Public Sub Clear()
        ht.Clear()
    End Sub
    ''' <inheritdoc></inheritdoc>
    Public Function Remove(key As String) As Boolean Implements InterfaceHashtableManager(Of T).Remove
        Try
            If key Is Nothing Then Return False
            Dim o As T
            ' True only if the key was present and removed; the removed value is discarded.
            Return ht.TryRemove(key, o)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, "hashtable Remove")
        End Try
        Return False
    End Function
    ''' <inheritdoc></inheritdoc>
    Public Sub Save(fs As String) Implements InterfaceHashtableManager(Of T).Save
        ' Writes the whole dictionary, with FileMode.Create replacing any existing file; this runs
        ' without taking the lock on ht.
        SaveMemFileFromHashtable(Of ConcurrentDictionary(Of String, T))(fs, ht, "ClassHashTableHelper", IO.FileMode.Create)
    End Sub
    ''' <inheritdoc></inheritdoc>
    Public Sub Load(fs As String) Implements InterfaceHashtableManager(Of T).Load
        ' A missing file leaves the current contents untouched; an existing file that reads back
        ' as Nothing empties the map instead.
        If FileIO.FileSystem.FileExists(fs) Then
            Dim o As ConcurrentDictionary(Of String, T) = ReadMemFile2CoT(Of T)(fs)
            If o IsNot Nothing Then
                ht = o
            Else
                ht = New ConcurrentDictionary(Of String, T)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A Nothing key and a missing key both return Nothing, i.e. the default of T (0 for a numeric
    ''' T), so a stored default value cannot be told apart from absence; isContainsKey can.
    ''' </summary>
    Public Function GetValue(key As String) As T Implements InterfaceHashtableManager(Of T).GetValue
        If key Is Nothing Then
            Return Nothing
        End If
        If ht IsNot Nothing Then
            Dim v As T
            If (ht.TryGetValue(key, v)) Then
                Return v
            Else
                Return Nothing
            End If
        Else
            ' Replaces a map that was set to Nothing through the public setter, so later calls
            ' find an empty map.
            ht = New ConcurrentDictionary(Of String, T)
            Return Nothing
        End If
    End Function

    Public Function isContainsKey(key As String) As Boolean Implements InterfaceHashtableManager(Of T).isContainsKey
        If key Is Nothing Then
            ' Nothing converts to False for the Boolean result.
            Return Nothing
        End If
        Return ht.ContainsKey(key)
    End Function
End Class

''' <summary>
''' 带timer, 能够检测超时的hash表
''' </summary>
<Serializable> _
Public Class ClassHashtableHelperWithTimer(Of T)
    Implements InterfaceHashtableManager(Of T)
    '初始化完成事件
    Public Event InitOk()

    ''' <summary>
    ''' Excluded from serialization. AutoReset keeps its default, so Elapsed fires every Interval
    ''' until the handler stops it.
    ''' </summary>
    <NonSerialized> Private WithEvents checkTimer As New Timers.Timer

    ''' <summary>
    ''' Stamped by every Add, Update and Remove, and reset when InitOk is raised; the quiet time is
    ''' measured from here.
    ''' </summary>
    Private lastChangeDate As Date = Now

    Public Property tag As String = ""
    Private initDate As Date = Now                                                                          '初始化的时间
    Private _isEnableCheck As Boolean = False                                                              '是否允许超时检测

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only this constructor enables the check. With the parameterless one, _isEnableCheck stays
    ''' False, the timer is never started and writes do not start it either, so InitOk is never
    ''' raised.
    ''' </summary>
    Public Sub New(isEnableCheck As Boolean)
        _isEnableCheck = isEnableCheck
        If isEnableCheck Then
            With checkTimer
                ' Poll once per second; the 10-second threshold is checked in checkTimer_Elapsed.
                .Interval = 1000
                .Start()
                initDate = Now
            End With
        End If
    End Sub
    Public Property ht As New ConcurrentDictionary(Of String, T)

    '获取copy数组
    Public Function GetCopy() As ClassHashtableHelperWithTimer(Of T)
        SyncLock ht
            Dim copy As ClassHashtableHelperWithTimer(Of T) = DeepCopyByReflect(Of ClassHashtableHelperWithTimer(Of T))(Me, "")
            Return copy
        End SyncLock
    End Function

    Public Function Update(key As String, t As T) As Boolean
        Try
            If key Is Nothing Then
                Return False
            End If
            ' Each write pushes the quiet deadline back and restarts the timer if it stopped after
            ' an earlier InitOk.
            lastChangeDate = Now
            If _isEnableCheck Then
                checkTimer.Start()
            End If
            SyncLock ht
                Dim o As T
                Dim flag As Boolean = ht.TryGetValue(key, o)
                If flag Then
                    flag = ht.TryUpdate(key, t, o)
                Else
                    flag = ht.TryAdd(key, t)
                End If
                Return flag
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassHashTableHelper_ Update")
        End Try
        Return False
    End Function

    Public Function GetCount() As Integer
        Return ht.Count
    End Function

    Public Function GetKeys() As List(Of String)

        Dim col As ICollection(Of String) = ht.Keys
        Return col.ToList()
    End Function

    Public Function GetList() As List(Of T)
        Try
            SyncLock ht
                Dim _list As List(Of KeyValuePair(Of String, T)) = ht.ToList
                Dim retl As List(Of T) = New List(Of T)
                For Each kvp In _list
                    retl.Add(kvp.Value)
                Next
                Return retl
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassHashTableHelper_ GetList")
        End Try
        Return Nothing
    End Function

    Public Function GetIe() As IEnumerator(Of KeyValuePair(Of String, T))
        Return ht.GetEnumerator()
    End Function


    Public Function Add(key As String, t As T, Optional maxLen As Integer = 0) As Boolean Implements InterfaceHashtableManager(Of T).Add

        Try
            If key Is Nothing Then
                ClassMyLog.WriteEntry("err hashtable k is nothing")
                Return False
            End If
            If t Is Nothing Then
                ClassMyLog.WriteEntry("err hashtable t is nothing")
                Return False
            End If
            ' Stamped before the ht check, so a call that then fails on a Nothing map still delays
            ' InitOk.
            lastChangeDate = Now
            If _isEnableCheck Then
                checkTimer.Start()
            End If
            If ht Is Nothing Then
                ClassMyLog.WriteEntry("err hashtable ht is nothing")
                Return False
            End If
            SyncLock ht
                Dim o As T
                Dim flag As Boolean = ht.TryGetValue(key, o)
                If flag Then
                    flag = ht.TryUpdate(key, t, o)
                Else
                    flag = ht.TryAdd(key, t)
                End If
                Return flag
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassHashTableHelper_add")
        End Try
        Return False
    End Function

    Public Sub Clear()
        ht.Clear()
    End Sub

    Public Function Remove(key As String) As Boolean Implements InterfaceHashtableManager(Of T).Remove
        Try
            If key Is Nothing Then Return False
            ' Stamped even when the key is absent, so a remove that finds nothing still delays
            ' InitOk.
            lastChangeDate = Now
            If _isEnableCheck Then
                checkTimer.Start()
            End If
            Dim o As T
            Return ht.TryRemove(key, o)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, "hashtable Remove")
        End Try
        Return False
    End Function

    Public Sub Save(fs As String) Implements InterfaceHashtableManager(Of T).Save
        SaveMemFileFromHashtable(Of ConcurrentDictionary(Of String, T))(fs, ht, "ClassHashTableHelper", IO.FileMode.Create)
    End Sub

    Public Sub Load(fs As String) Implements InterfaceHashtableManager(Of T).Load
        If FileIO.FileSystem.FileExists(fs) Then
            Dim o As ConcurrentDictionary(Of String, T) = ReadMemFile2CoT(Of T)(fs)
            If o IsNot Nothing Then
                ht = o
            Else
                ht = New ConcurrentDictionary(Of String, T)
            End If
        End If
    End Sub

    Public Function GetValue(key As String) As T Implements InterfaceHashtableManager(Of T).GetValue
        If key Is Nothing Then
            Return Nothing
        End If
        If ht IsNot Nothing Then
            Dim v As T
            If (ht.TryGetValue(key, v)) Then
                Return v
            Else
                Return Nothing
            End If
        Else
            ht = New ConcurrentDictionary(Of String, T)
            Return Nothing
        End If
    End Function

    Public Function isContainsKey(key As String) As Boolean Implements InterfaceHashtableManager(Of T).isContainsKey
        If key Is Nothing Then
            Return Nothing
        End If
        Return ht.ContainsKey(key)
    End Function

    '超时的通知
    Private Sub checkTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        ' Example: with the last write at 10:00:00, the ticks at :01 through :10 see a difference
        ' of 10 or less and do nothing. The first tick that reports 11 seconds logs, resets the
        ' stamp, stops the timer and raises InitOk. The handler runs on a thread-pool thread, so
        ' InitOk handlers run there too, and exceptions are logged rather than rethrown.
        Try
            '必须大于10秒, 才用触发
            If DateDiff(DateInterval.Second, lastChangeDate, Now) > 10 Then
                '名字存在, 才用打印
                If tag.Length > 0 Then
                    ClassMyLog.WriteEntry(String.Format("{0},开始时间:{1},初始化完成", tag, initDate))
                End If

                lastChangeDate = Now
                If checkTimer IsNot Nothing Then
                    If checkTimer.Enabled Then
                        checkTimer.Enabled = False
                        checkTimer.Stop()
                    End If
                End If

                RaiseEvent InitOk()
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "hashtable checkTimer_Elapsed")
        End Try

    End Sub
End Class

''' <summary>
''' Same quiet-time detection as ClassHashtableHelperWithTimer, but values go into a non-generic
''' Hashtable as Object and are converted back to T on read.
''' </summary>
<Serializable> _
Public Class ClassHashTableHelperHash(Of T)
    Implements InterfaceHashtableManager(Of T)
    '初始化完成事件
    Public Event InitOk()
    Private WithEvents checkTimer As New Timers.Timer

    Private lastChangeDate As Date = Now

    Public Property tag As String = ""
    Private initDate As Date = Now                                                                          '初始化的时间
    Private _isEnableCheck As Boolean = False                                                              '是否允许超时检测

    Public Sub New()

    End Sub

    Public Sub New(isEnableCheck As Boolean)
        _isEnableCheck = isEnableCheck
        If isEnableCheck Then
            With checkTimer
                .Interval = 1000
                .Start()
                initDate = Now
            End With
        End If
    End Sub

    ''' <summary>
    ''' The synchronized wrapper covers single calls; compound steps and enumeration also lock
    ''' SyncRoot, which GetRoot exposes to callers.
    ''' </summary>
    Public Property ht As Hashtable = Hashtable.Synchronized(New Hashtable)

    Public Sub Update(key As String, t As T)
        If key Is Nothing Then
            Return
        End If
        lastChangeDate = Now
        If _isEnableCheck Then
            checkTimer.Start()
        End If
        ' ht(key) = t adds a missing key or overwrites an existing one in one step; a Nothing key
        ' is ignored silently, with no result reported.
        SyncLock ht.SyncRoot
            ht(key) = t
        End SyncLock
    End Sub

    Public Function GetCount() As Integer
        Return ht.Count
    End Function

    ''' <summary>
    ''' Hashtable.Clone is shallow: the returned table shares the same key and value objects.
    ''' </summary>
    Public Function Clone() As Object
        Return ht.Clone()
    End Function

    Public Function GetKeys() As List(Of String)
        ' Enumeration runs under SyncRoot because a Hashtable enumerator throws
        ' InvalidOperationException if the table changes meanwhile.
        SyncLock ht.SyncRoot
            Dim ie As IEnumerator = ht.Keys.GetEnumerator

            Dim retl As List(Of String) = New List(Of String)
            Do While ie.MoveNext()
                Dim item As String = ie.Current
                retl.Add(item)

            Loop
            Return retl
        End SyncLock
    End Function

    Public Function GetList() As List(Of T)
        SyncLock ht.SyncRoot
            Dim retl As List(Of T) = New List(Of T)
            Dim ie As IEnumerator = ht.Values.GetEnumerator
            Do While ie.MoveNext()
                Dim item As T = ie.Current
                retl.Add(item)
            Loop
            Return retl
        End SyncLock
    End Function

    Public Function GetIe() As IEnumerator(Of T)
        ' Enumerates the live Values without a lock; callers iterating while others write can hold
        ' GetRoot() to avoid that InvalidOperationException.
        Return ht.Values.Cast(Of T)().GetEnumerator()
    End Function

    ''' <summary>
    ''' Returns True when stored. Any exception, such as the one a Nothing key causes, is logged and
    ''' returns False, after lastChangeDate has already been stamped.
    ''' </summary>
    Public Function Add(key As String, t As T, Optional maxLen As Integer = 0) As Boolean Implements InterfaceHashtableManager(Of T).Add
        Try
            lastChangeDate = Now
            If _isEnableCheck Then
                checkTimer.Start()
            End If
            SyncLock ht.SyncRoot
                ' A missing key reads as Nothing and goes to ht.Add. A key stored with a Nothing
                ' value also reads as Nothing, so ht.Add throws on the duplicate and the call
                ' returns False.
                Dim ot As T = ht.Item(key)
                If ot Is Nothing Then
                    ht.Add(key, t)
                Else
                    ht.Item(key) = t
                End If
            End SyncLock
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassHashTableHelper_add")
        End Try

        Return False
    End Function


    Public Function Remove(key As String) As Boolean Implements InterfaceHashtableManager(Of T).Remove
        If key Is Nothing Then
            Return False
        End If
        lastChangeDate = Now
        If _isEnableCheck Then
            checkTimer.Start()
        End If
        SyncLock ht.SyncRoot
            ' Presence is judged by the stored value, so a key holding Nothing reports False and
            ' stays in the table.
            Dim ot As Object = ht.Item(key)
            If ot IsNot Nothing Then
                ht.Remove(key)
                Return True
            End If
            Return False
        End SyncLock
    End Function

    Public Sub Save(fs As String) Implements InterfaceHashtableManager(Of T).Save
        ' Holding SyncRoot during the write keeps the locked writers here out until the file is
        ' complete; FileMode.Create overwrites any existing file.
        SyncLock ht.SyncRoot
            SaveMemFileFromHashtable(Of Hashtable)(fs, ht, "ClassHashTableHelper", IO.FileMode.Create)
        End SyncLock
    End Sub

    Public Sub Load(fs As String) Implements InterfaceHashtableManager(Of T).Load
        ' The lock is on the old table's SyncRoot; once ht is replaced, later callers lock the new
        ' table's root. A missing file leaves the table as it was.
        SyncLock ht.SyncRoot
            If FileIO.FileSystem.FileExists(fs) Then
                Dim o As Hashtable = ReadMemFile2Hashtable(Of Hashtable)(fs)
                If o IsNot Nothing Then
                    ht = o
                Else
                    ht = New Hashtable
                End If
            End If

        End SyncLock
    End Sub

    Public Function GetValue(key As String) As T Implements InterfaceHashtableManager(Of T).GetValue
        If key Is Nothing Then
            Return Nothing
        End If

        If ht IsNot Nothing Then
            ' The indexer returns Nothing for a missing key, which converts to the default of T.
            Return ht(key)
        Else
            ht = New Hashtable
            Return ht(key)
        End If
    End Function

    Public Function isContainsKey(key As String) As Boolean Implements InterfaceHashtableManager(Of T).isContainsKey
        Return ht.ContainsKey(key)
    End Function

    ''' <summary>
    ''' Lets callers lock the same object as the compound operations here, for example around GetIe;
    ''' after Load replaces ht this returns the new table's root.
    ''' </summary>
    Public Function GetRoot() As Object
        Return ht.SyncRoot
    End Function


    '超时的通知
    Private Sub checkTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        '必须大于10秒, 才用触发
        If DateDiff(DateInterval.Second, lastChangeDate, Now) > 10 Then
            '名字存在, 才用打印
            If tag.Length > 0 Then
                ClassMyLog.WriteEntry(String.Format("{0},开始时间:{1},初始化完成", tag, initDate))
            End If
            lastChangeDate = Now
            ' Stopping ends the one-second polling until the next Add, Update or Remove restarts
            ' it, and the stamp reset above makes that next check count from this moment.
            checkTimer.Stop()
            RaiseEvent InitOk()
        End If
    End Sub
End Class
