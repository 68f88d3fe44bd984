' Shows a progress dialog whose one-second timer raises the bar by one each tick, moving each tick
' onto the UI thread, and closes itself once the count passes 100 or when StopProcess is called.
Imports System
Imports System.Windows.Forms
Imports System.Timers

Public Class FrmProcessInfo

    ''' <summary>
    ''' Elapsed fires on a thread-pool thread here, so the handler below must marshal before
    ''' touching controls.
    ''' </summary>
    Private WithEvents processTimer As New System.Timers.Timer
    Private processValue As Integer = 0
    Public Delegate Sub DelegateProcess()

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
        ButtonClose.Visible = False
    End Sub

    Private Sub FrmProcessInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ButtonClose.Visible = False
        With processTimer
            .Interval = 1000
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

    ''' <summary>
    ''' Ticks 1 to 101 show 0 to 100, and tick 102 sees 101, so the form closes after about 102
    ''' seconds.
    ''' </summary>
    Private Sub ShowProcess()
        If processValue > 100 Then
            processTimer.Stop()
            processValue = 0
            Me.Close()
        End If
        ProgressBar.Value = processValue
        processValue += 1
    End Sub

    Private Sub processTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles processTimer.Elapsed
        If Me.InvokeRequired Then
            ' BeginInvoke queues the update on the UI thread without blocking the timer thread.
            Me.BeginInvoke(New DelegateProcess(AddressOf ShowProcess))
        Else
            ShowProcess()
        End If
    End Sub

End Class
