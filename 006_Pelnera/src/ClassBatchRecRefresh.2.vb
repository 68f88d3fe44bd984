' Keeps the latest record per terminal and hands the records out in slices, so display updates are
' spread across a period. BatchRec stores a vehicle-info and message pair keyed by terminal ID,
' replacing any earlier one. Each time the restore timer fires, it swaps in a fresh table, copies
' the old one into batchDisplayList and starts the display timer. That timer then raises
' NeedDisplay with sendPerNum entries per tick until the snapshot is used up. The first time the
' table passes 50 entries, BatchRec takes the same snapshot at once instead of waiting.
Imports CommonDll
Imports WindowsControlLibrary

Public Class ClassBatchRecRefresh

    Private recHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private restoreTime As Integer = 30 * 1000
    Private displayTime As Integer = 3 * 1000
    Private WithEvents restoreTimer As New Timers.Timer(restoreTime)
    Private WithEvents batchDisplayTimer As New Timers.Timer(displayTime)
    ''' <summary>
    ''' Number of display ticks in one restore period; with the defaults, 30000 / 3000 gives 10.
    ''' </summary>
    Private splitTime As Integer = restoreTime / displayTime
    Private isFirstLoadOk As Boolean = False
    Private batchDisplayList(0) As KeyValuePair(Of String, Object)
    Private sendCount As Integer = 0, sendPerNum As Integer = 0

    ''' <summary>
    ''' Arguments are in seconds; unless both are positive and restore is longer than display, the 3
    ''' s and 30 s defaults stay.
    ''' </summary>
    Public Sub New(_dt As Integer, _rt As Integer)
        If _dt > 0 And _rt > 0 And _rt > _dt Then
            displayTime = _dt * 1000
            restoreTime = _rt * 1000
            ' Assigning a new timer to a WithEvents field re-attaches the Handles methods to the
            ' new instance.
            restoreTimer = New Timers.Timer(restoreTime)
            batchDisplayTimer = New Timers.Timer(displayTime)
            splitTime = restoreTime / displayTime
        End If
        restoreTimer.Start()
    End Sub

    Public Sub BatchRec(vi As ClassVehicleInfo, sm As ClassSendMsg)
        Dim obj = recHash(sm.MyTerminalID)
        If obj Is Nothing Then
            ' Each value is a two-element array of the vehicle info and the message, and this is
            ' what NeedDisplay delivers.
            recHash.Add(sm.MyTerminalID, {vi, sm})
        Else
            recHash(sm.MyTerminalID) = {vi, sm}
        End If
        ' This happens once per instance, so the first screen fills without waiting a whole
        ' restore period.
        If recHash.Count > 50 And isFirstLoadOk = False Then
            isFirstLoadOk = True
            Dim temp As Hashtable = recHash
            recHash = Hashtable.Synchronized(New Hashtable)
            Dim en As IEnumerator = temp.GetEnumerator
            Array.Resize(batchDisplayList, temp.Count)
            Dim i As Integer = 0
            Do While en.MoveNext
                Dim de As DictionaryEntry = en.Current
                Dim key As String = de.Key, value = de.Value
                batchDisplayList(i) = New KeyValuePair(Of String, Object)(key, value)
                i += 1
            Loop
            ' Ceiling division: 53 entries with splitTime 10 gives 53 Mod 10 = 3, so sendPerNum is
            ' 6. That takes nine ticks, eight of 6 and a last one of 5.
            If batchDisplayList.Length Mod splitTime <> 0 Then
                sendPerNum = (batchDisplayList.Length \ splitTime) + 1
            Else
                sendPerNum = batchDisplayList.Length \ splitTime
            End If
            If sendPerNum > 0 Then
                batchDisplayTimer.Start()
            End If
        End If
    End Sub

    Private Sub restoreTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles restoreTimer.Elapsed
        Try
            Dim temp As Hashtable = recHash
            recHash = Hashtable.Synchronized(New Hashtable)
            ' The display timer is stopped and the slice index reset before batchDisplayList is
            ' overwritten by the new snapshot.
            batchDisplayTimer.Stop()
            sendCount = 0
            ' Locking the old table's SyncRoot holds off writes through the synchronized wrapper
            ' while it is enumerated.
            SyncLock temp.SyncRoot
                Dim en As IEnumerator = temp.GetEnumerator
                Array.Resize(batchDisplayList, temp.Count)
                Dim i As Integer = 0
                Do While en.MoveNext
                    Dim de As DictionaryEntry = en.Current
                    Dim key As String = de.Key, value = de.Value
                    batchDisplayList(i) = New KeyValuePair(Of String, Object)(key, value)
                    i += 1
                Loop
            End SyncLock
            If batchDisplayList.Length Mod splitTime <> 0 Then
                sendPerNum = (batchDisplayList.Length \ splitTime) + 1
            Else
                sendPerNum = batchDisplayList.Length \ splitTime
            End If
            ' An empty snapshot gives sendPerNum 0, so the display timer stays off.
            If sendPerNum > 0 Then
                batchDisplayTimer.Start()
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "restoreTimer_Elapsed")
        End Try

    End Sub

    Public Event NeedDisplay(sender As Object, displayList() As KeyValuePair(Of String, Object))

    Private Sub batchDisplayTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles batchDisplayTimer.Elapsed
        Try
            ' A full slice is sent while more entries remain after it. Otherwise the remainder is
            ' sent, the index resets and the timer stops. With 53 entries at 6 per slice, tick 9
            ' sends 53 - 48 = 5.
            If sendPerNum * (sendCount + 1) < batchDisplayList.Length Then
                Dim part(sendPerNum - 1) As KeyValuePair(Of String, Object)
                Array.Copy(batchDisplayList, sendCount * sendPerNum, part, 0, part.Length)
                RaiseEvent NeedDisplay(Me, part)
                sendCount += 1
            Else
                Dim part((batchDisplayList.Length) - sendPerNum * sendCount - 1) As KeyValuePair(Of String, Object)
                Array.Copy(batchDisplayList, sendCount * sendPerNum, part, 0, part.Length)
                RaiseEvent NeedDisplay(Me, part)
                sendCount = 0
                batchDisplayTimer.Stop()
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "batchDisplayTimer_Elapsed")
        End Try
    End Sub
End Class
