' Shows a progress bar that a System.Timers.Timer advances once per second, closing the form when
' the count passes 100 or StopProcess is called. Ticks arrive off the UI thread and are passed to
' it before the bar is touched.
Imports System.Timers

Public Class FrmProcessInfo
    Inherits WindowsControlLibrary.MyControls.YWinForm

    Private WithEvents processTimer As New System.Timers.Timer
    Private processValue As Integer = 0
    Public Delegate Sub DelegateProcess()

    Private Sub ButtonClose_Click(sender As System.Object, e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
        ButtonClose.Visible = False
    End Sub

    Private Sub FrmProcessInfo_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ButtonClose.Visible = False
        With processTimer
            ' If StartProcess runs before Load, the timer uses its default interval.
            .Interval = 1000 * 1
        End With
    End Sub

    Public Sub StopProcess()
        processTimer.Stop()
        processValue = 0
        Me.Close()
    End Sub

    Public Sub StartProcess()
        processTimer.Start()
    End Sub

    Private Sub ShowProcess()
        ' After 0 to 100 have been shown, the next tick sees 101, so it stops the timer and resets
        ' the count to 0.
        If processValue > 100 Then
            processTimer.Stop()
            processValue = 0
            Me.Close()
        End If
        ProgressBar.Value = processValue
        processValue = processValue + 1
    End Sub

    Private Sub processTimer_Elapsed(sender As System.Object, e As System.Timers.ElapsedEventArgs) Handles processTimer.Elapsed
        If Me.InvokeRequired Then
            ' BeginInvoke queues the update without blocking the timer thread.
            BeginInvoke(New DelegateProcess(AddressOf ShowProcess))
        Else
            ShowProcess()
        End If
    End Sub
End Class
