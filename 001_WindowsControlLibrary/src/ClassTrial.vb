''' <summary>
''' Raises Trial_Arrial once the given end date has passed, checked each minute by a timer started
''' in the constructor. DateDiff counts minute boundaries, so an end of 10:00 fires at the 10:01
''' tick but not at 10:00:30. The timer is never stopped, so the event repeats every minute after
''' that.
''' </summary>
Public Class ClassTrial

    Private WithEvents myTimer As New System.Timers.Timer
    Private myEndDate As DateTime = Nothing

    Public Event Trial_Arrial(ByVal sender As Object, ByVal endDate As DateTime)

    Public Sub New(ByVal endDate As DateTime)
        Try
            With myTimer
                .Interval = 60000
                .Start()
                myEndDate = endDate
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub myTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimer.Elapsed
        Try
            If DateDiff(DateInterval.Minute, myEndDate, Now) > 0 Then
                RaiseEvent Trial_Arrial(sender, myEndDate)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
