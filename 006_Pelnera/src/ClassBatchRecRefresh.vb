' Splits a pending array of key/value records into fixed-size slices and raises NeedDisplay once
' per slice on each batchDisplayTimer tick. The timer stops after the final slice, which may be
' shorter. Both timers are System.Timers.Timer, so handlers run on thread-pool threads, and the
' constructor starts only restoreTimer.
Partial Public Class ClassBatchRecRefresh
    Private recHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private restoreTime As Integer = 30000
    Private displayTime As Integer = 3 * 1000
    Private WithEvents restoreTimer As Timers.Timer = New Timers.Timer(restoreTime)
    Private WithEvents batchDisplayTimer As Timers.Timer = New Timers.Timer(displayTime)
    ''' <summary>
    ''' Gives the number of display ticks per restore period. The defaults give 30000 / 3000 = 10,
    ''' and CInt rounds halves to even, so 10 s over 4 s gives 2.5 → 2.
    ''' </summary>
    Private splitTime As Integer = CInt(restoreTime / displayTime)
    Private isFirstLoadOk As Boolean = False
    Private batchDisplayList() As KeyValuePair(Of String, Object) = New KeyValuePair(Of String, Object)(0) {}
    Private sendCount As Integer = 0
    Private sendPerNum As Integer = 0
    Sub New(ByVal _dt As Integer, ByVal _rt As Integer)
        ' Takes seconds; both must be positive and restore longer than display, otherwise the 3 s
        ' and 30 s defaults stay. Reassigning the WithEvents fields moves the Handles wiring onto
        ' the new timers.
        If _dt > 0 And _rt > 0 And _rt > _dt Then
            displayTime = _dt * 1000
            restoreTime = _rt * 1000
            restoreTimer = New Timers.Timer(restoreTime)
            batchDisplayTimer = New Timers.Timer(displayTime)
            splitTime = CInt(restoreTime / displayTime)
        End If
        Me.restoreTimer.Start()
    End Sub


    Public Event NeedDisplay(ByVal sender As Object, ByVal displayList() As KeyValuePair(Of String, Object))

    Private Sub batchDisplayTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles batchDisplayTimer.Elapsed
        Try
            ' With 25 records and sendPerNum 10, the ticks send 0–9, then 10–19, then 20–24
            ' through the else branch, which resets sendCount and stops the timer.
            If sendPerNum * (sendCount + 1) < batchDisplayList.Length Then
                Dim myDisplayList((sendPerNum - 1)) As KeyValuePair(Of String, Object)
                Array.Copy(batchDisplayList, sendCount * sendPerNum, myDisplayList, 0, myDisplayList.Length)
                RaiseEvent NeedDisplay(Me, myDisplayList)
                sendCount += 1
            Else
                Dim myDisplayList((batchDisplayList.Length - sendPerNum * sendCount - 1)) As KeyValuePair(Of String, Object)
                Array.Copy(batchDisplayList, sendCount * sendPerNum, myDisplayList, 0, myDisplayList.Length)
                RaiseEvent NeedDisplay(Me, myDisplayList)
                sendCount = 0
                batchDisplayTimer.Stop()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "batchDisplayTimer_Elapsed")
        End Try

    End Sub
End Class
