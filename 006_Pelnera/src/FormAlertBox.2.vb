' Shows an alert dialog for a vehicle number, replaying an alert sound on a two-second timer and
' then closing itself. The constructor stores the vehicle number and terminal id, which the button
' handlers read. The buttons forward commands to other forms: removing the window, requesting a
' call or listen with the configured emergency phone, taking a photo, or centering the map on the
' terminal.
Imports WindowsControlLibrary
Public Class FormAlertBox
    Sub New(ByVal vno As String, ByVal tid As String)
        InitializeComponent()
        Me.tid = tid
        Me.vno = vno
        Label1.Text = String.Format("{0}报警...", vno)
    End Sub

    ''' <summary>
    ''' Counts the repeats driven by the timer.
    ''' </summary>
    Dim i As Integer = 0
    Dim tid As String = ""
    Dim vno As String = ""

    Private Sub FormAlertBox_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            With Timer1
                .Interval = 2000
                .Start()
            End With

            FrmGisClientNew.AlertPlaySound(EnumALertSoundType.AlertBox)

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "FormAlertBox_Load")
        End Try

    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        ' Load plays the sound once and ticks with i from 0 to 3 play it four more times, so the
        ' fifth tick, about ten seconds in, closes the form.
        If i > 3 Then
            Timer1.Stop()
            Me.Close()
            Return
        End If
        FrmGisClientNew.AlertPlaySound(EnumALertSoundType.AlertBox)
        i += 1
    End Sub

    Private Sub YnButtonCancelAlert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YnButtonCancelAlert.Click
        SendMsgToComm(EnumCommCmd.RemoveWindow, tid)
    End Sub

    Private Sub YnButtonCall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YnButtonCall.Click
        FrmMain.SendMsgToComm("cmdlisten", String.Format("3,{0}", vno), String.Format("{0},{1}", tid, My.Settings.appEmergencyPhone))

    End Sub

    Private Sub YnButtonListen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YnButtonListen.Click
        ' Differs from the call request only in the leading code, 1 instead of 3, before the
        ' vehicle number.
        FrmMain.SendMsgToComm("cmdlisten", String.Format("1,{0}", vno), String.Format("{0},{1}", tid, My.Settings.appEmergencyPhone))
    End Sub

    Private Sub YnButtonTakePhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YnButtonTakePhoto.Click
        FrmMain.SendMsgToComm("cmdtakephoto", tid, 0, 2, 0)
    End Sub

    Private Sub YnButtonCurrentPos_Click(sender As System.Object, e As System.EventArgs) Handles YnButtonCurrentPos.Click
        _frmGisClientNew.SetMapCenterByTid(tid, True)
    End Sub

End Class
