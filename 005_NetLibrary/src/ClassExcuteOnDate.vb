' Schedules callbacks on System.Timers timers: daily at a clock time, daily at a whole hour, at
' the top of every hour, at chosen hours of the day, or on one day of the month. Each scheduler
' re-raises the tick as a TimeArrial event carrying the caller's tag object. Each computes the
' first delay from the current clock and starts its timer. On the first Elapsed it resets Interval
' to a fixed day or hour, relying on the timer's repeat to keep firing. The monthly scheduler
' wraps a daily one and filters its ticks by day of month, while ClassMyTimer is a separate Timer
' subclass that only carries extra values.
Imports System.Timers
Imports CommonDll

<Serializable()> _
Public Class ClassExcuteOnMonth
    ''' <summary>
    ''' Marked NonSerialized, so a deserialized instance has no inner scheduler and raises nothing.
    ''' </summary>
    <NonSerialized()> Private WithEvents checkTimer As ClassExcuteOnDate
    Dim tag As Object
    Dim _checkDay As Integer

    Public Sub New(ByVal d As Integer, ByVal h As Integer, ByVal m As Integer, ByVal s As Integer, ByVal tagObj As Object)
        tag = tagObj
        _checkDay = d
        ' The inner scheduler fires at h:m:s every day; the day-of-month filter is applied in the
        ' handler below.
        checkTimer = New ClassExcuteOnDate(h, m, s, tagObj)
    End Sub
    Private Sub checkTimer_Elapsed(ByVal sender As System.Object, ByVal e As Object) Handles checkTimer.TimeArrial
        ' Example: with d=15, the daily tick on the 14th is dropped and the one on the 15th is
        ' raised; a d larger than the month's length raises nothing in that month.
        If Now.Day = _checkDay Then
            ' sender is passed through from the inner scheduler, which passes the
            ' System.Timers.Timer that elapsed.
            RaiseEvent TimeArrial(sender, tag)
        End If
    End Sub
    Public Event TimeArrial(o As Object, tag As Object)
End Class
<Serializable()> _
Public Class ClassExcuteOnDate
    <NonSerialized()> Private WithEvents checkTimer As System.Timers.Timer
    Dim tag As Object

    Public Sub New(ByVal h As Integer, ByVal m As Integer, ByVal s As Integer, ByVal tagObj As Object)
        tag = tagObj
        'getNextFireTime,准备时间数据
        checkTimer = New System.Timers.Timer
        ' The target is today at h:m:s; the DateTime constructor throws for an hour outside 0-23
        ' or a minute or second outside 0-59.
        Dim objEventTime As New DateTime(Now.Year, Now.Month, Now.Day, h, m, s)
        ' Example: created at 10:00:00 with 9,30,0, today's 09:30 has passed, so the delay is
        ' 84,600 seconds (84,600,000 ms) to tomorrow 09:30; with 11,0,0 it is 3,600 seconds.
        If DateTime.Compare(Now, objEventTime) > 0 Then
            Dim objEventTimeNextDay As DateTime
            objEventTimeNextDay = objEventTime.AddDays(1)
            With checkTimer
                ' DateDiff returns a negative count here because the target is later than Now,
                ' hence Math.Abs; it counts whole seconds only.
                .Interval = Math.Abs(DateDiff(DateInterval.Second, objEventTimeNextDay, Now)) * 1000
                .Start()
            End With
        Else
            With checkTimer
                .Interval = Math.Abs(DateDiff(DateInterval.Second, objEventTime, Now)) * 1000
                .Start()
            End With
        End If
        
    End Sub
    Private Sub checkTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        RaiseEvent TimeArrial(sender, tag)
        With checkTimer
            ' Setting Interval on a running timer restarts its countdown, and AutoReset stays at
            ' its default, so after the first fire the event repeats every 24 hours from this
            ' handler.
            .Interval = 24 * 3600 * 1000
        End With
    End Sub
    Public Event TimeArrial(o As Object, tag As Object)
End Class
Public Class ClassExcuteOnTime
    Private WithEvents checkTimer As System.Timers.Timer
    Dim tag As Object

    Public Sub New(ByVal sendBaseTime As Integer, ByVal tagObj As Object)
        tag = tagObj

        ''initial timer
        checkTimer = New System.Timers.Timer
        ' Same scheduling as ClassExcuteOnDate, except that sendBaseTime is the hour of day and
        ' minutes and seconds are zero.
        Dim objEventTime As New DateTime(Now.Year, Now.Month, Now.Day, sendBaseTime, 0, 0)
        If DateTime.Compare(Now, objEventTime) > 0 Then
            Dim objEventTimeNextDay As DateTime
            objEventTimeNextDay = objEventTime.AddDays(1)
            With checkTimer
                .Interval = Math.Abs(DateDiff(DateInterval.Second, objEventTimeNextDay, Now)) * 1000
                .Start()
            End With
        Else
            With checkTimer
                .Interval = Math.Abs(DateDiff(DateInterval.Second, objEventTime, Now)) * 1000
                .Start()
            End With
        End If

    End Sub
    Private Sub checkTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        RaiseEvent TimeArrial(sender, tag)
        With checkTimer
            .Interval = 24 * 3600 * 1000
        End With
    End Sub
    Public Event TimeArrial(o As Object, tag As Object)
End Class


Public Class ClassExcuteOnHour
    Private WithEvents checkTimer As System.Timers.Timer
    Dim tag As Object

    Public Sub New(ByVal sendBaseTime As Integer, ByVal tagObj As Object)
        tag = tagObj

        ''initial timer
        checkTimer = New System.Timers.Timer
        ' The target is the start of the current hour, which is earlier than Now except exactly on
        ' the boundary, so the first branch waits for the next hour; example: at 10:15:20 the
        ' delay is 2,680 seconds to 11:00:00.
        Dim objEventTime As New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, 0, 0)
        If DateTime.Compare(Now, objEventTime) > 0 Then
            Dim objEventTimeNextDay As DateTime
            objEventTimeNextDay = objEventTime.AddHours(1)
            With checkTimer
                .Interval = Math.Abs(DateDiff(DateInterval.Second, objEventTimeNextDay, Now)) * 1000
                .Start()
            End With
        Else
            With checkTimer
                .Interval = Math.Abs(DateDiff(DateInterval.Second, objEventTime, Now)) * 1000
                .Start()
            End With
        End If


    End Sub
    Private Sub checkTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        RaiseEvent TimeArrial(sender, tag)
        With checkTimer
            ' After the first tick the event repeats hourly.
            .Interval = 3600 * 1000
        End With
    End Sub
    Public Event TimeArrial(o As Object, tag As Object)
End Class

Public Class ClassExcuteOnHours
    Private WithEvents checkTimer As New System.Timers.Timer
    Dim tag As Object
    Dim _sendBaseTimeList As New List(Of Integer)
    Public Sub StopTimer()
        checkTimer.Stop()
    End Sub
    Public Sub StartTimer()
        checkTimer.Start()
    End Sub
    Public Sub New(ByVal sendBaseTimeList As List(Of Integer), ByVal tagObj As Object)
        tag = tagObj
        Try
            ' The caller's list is kept by reference, so later changes to it change which hours
            ' raise.
            _sendBaseTimeList = sendBaseTimeList
            If _sendBaseTimeList.Count > 0 Then
                Dim objEventTime As New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, 0, 0)
                If DateTime.Compare(Now, objEventTime) > 0 Then
                    Dim objEventTimeNextDay As DateTime
                    objEventTimeNextDay = objEventTime.AddHours(1)
                    With checkTimer
                        ' The extra second makes the tick land just after the boundary so Now.Hour
                        ' in the handler reads the new hour; example: at 10:15:20 the delay is
                        ' 2,681 seconds, firing at 11:00:01 with hour 11.
                        .Interval = (Math.Abs(DateDiff(DateInterval.Second, objEventTimeNextDay, Now)) + 1) * 1000
                        .Start()
                    End With
                Else
                    With checkTimer
                        .Interval = (Math.Abs(DateDiff(DateInterval.Second, objEventTime, Now)) + 1) * 1000
                        .Start()
                    End With
                End If
            Else
                ' With an empty list the timer stays stopped; even after StartTimer, every tick is
                ' filtered out.
                StopTimer()
            End If
            

        Catch ex As Exception
            ' Failures are logged, not rethrown, leaving whatever timer state was already set.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassExcuteOnHours_new" + ex.StackTrace)
        End Try
    End Sub
    Private Sub checkTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        ' Example: with the list {8, 20}, only the ticks at about 08:00:01 and 20:00:01 raise; the
        ' hourly interval is reset on every tick.
        Dim _tag As Integer = Now.Hour
        With checkTimer
            .Interval = 3600 * 1000
        End With
        If _sendBaseTimeList.IndexOf(_tag) >= 0 Then
            RaiseEvent TimeArrial(sender, tag)
        End If
    End Sub
    Public Event TimeArrial(o As Object, tag As Object)
End Class

''' <summary>
''' A timer that also carries a name, tag, integer flag and transObj, so code receiving it, for
''' example as an Elapsed sender, can read them back.
''' </summary>
Public Class ClassMyTimer
    Inherits System.Timers.Timer
    Private nameValue As String
    Private tagValue As Object
    Private flagValue As Integer
    Private transObjValue As Object
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)


        ' The base timer is disposed first, then the carried values are cleared; an exception
        ' there is logged rather than propagated.
        MyBase.Dispose(disposing)
        Try
            name = Nothing
            tag = Nothing
            transObj = Nothing
            flag = 0
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMyTimer_ Dispose")
        End Try
    End Sub
    Public Sub New(Optional ByVal interval As Double = 1000)
        MyBase.New(interval)
        'for background thread running status 
        transObjValue = New Object
    End Sub
    Public Property name() As String
        Get
            Return nameValue
        End Get
        Set(ByVal Value As String)
            nameValue = Value
        End Set
    End Property
    Public Property tag() As Object
        Get
            Return tagValue
        End Get
        Set(ByVal Value As Object)
            tagValue = Value
        End Set
    End Property
    Public Property flag() As Integer
        Get
            Return flagValue
        End Get
        Set(ByVal Value As Integer)
            flagValue = Value
        End Set
    End Property
    Public Property transObj() As Object
        Get
            Return transObjValue
        End Get
        Set(ByVal Value As Object)
            transObjValue = Value
        End Set
    End Property
End Class
