''' <summary>
''' Rate-limits access with two counters guarded by one lock. IsCanGet grants a request only while
''' both the per-minute and per-day counts are below their maximums, and then increments both. A
''' 60-second timer started in the constructor zeroes the minute counter. A ClassExcuteOnDate built
''' with 23, 59, 59 zeroes the day counter on its TimeArrial event. Limits of 0 deny every request.
''' </summary>
Public Class ClassAccessLimitManager
    Public Sub New(ByVal countPerMinute As Integer, ByVal countPerDay As Integer)
        _maxCountPerMinute = countPerMinute
        _maxCountPerDay = countPerDay
        minuteTimer.Start()
    End Sub
    Private _maxCountPerMinute As Integer = 0
    Private _maxCountPerDay As Integer = 0
    Private mCounter As Integer = 0
    Private dCounter As Integer = 0
    Private ReadOnly _counterLock As New Object()
    Private WithEvents minuteTimer As New System.Timers.Timer(60000)
    Private WithEvents excuteOnDay As New NetLibrary.ClassExcuteOnDate(23, 59, 59, Nothing)
    Public Function IsCanGet() As Boolean
        SyncLock _counterLock
            If mCounter < _maxCountPerMinute And dCounter < _maxCountPerDay Then
                mCounter += 1
                dCounter += 1
                Return True
            Else
                Return False
            End If
        End SyncLock
    End Function
    Private Sub minuteTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles minuteTimer.Elapsed
        SyncLock _counterLock
            mCounter = 0
        End SyncLock
    End Sub

    Private Sub excuteOnDay_TimeArrial(ByVal o As Object, ByVal tag As Object) Handles excuteOnDay.TimeArrial
        SyncLock _counterLock
            dCounter = 0
        End SyncLock
    End Sub
End Class
