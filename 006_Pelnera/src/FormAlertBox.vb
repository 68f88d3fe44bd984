' Shows an alert window for vno that repeats an alert sound and then closes itself, with buttons
' that send commands for tid. The constructor stores vno and tid, and the button handlers read
' them later. Load starts Timer1 and plays the first sound. Each tick plays the sound again until
' the counter passes three.
Imports WindowsControlLibrary.CommonData
Imports WeifenLuo.WinFormsUI.Docking
Imports WindowsControlLibrary.MapHelper
Imports WindowsControlLibrary

Public Class FormAlertBox
    Inherits WindowsControlLibrary.MyControls.YWinForm
    ''' <summary>
    ''' Counts the sounds played by ticks. Timer1_Tick closes the form once this exceeds 3.
    ''' </summary>
    Private i As Integer = 0
    Private tid As String = ""
    Private vno As String = ""
    Public Sub New(vno As String,tid As string)

        ' This call is required by the designer.
        InitializeComponent()
        Me.tid=tid
        Me.vno=vno
        ' Add any initialization after the InitializeComponent() call.
        Label1.Text = string.Format("{0}报警...",vno)
       
    End Sub
    Private Sub FormAlertBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            With Timer1
                ' At 2000 ms per tick, sounds play at load and at 2, 4, 6 and 8 seconds. The tick
                ' at 10 seconds closes the form.
                .Interval = 2000
                .Start()
            End With
            FrmGisClientNew.AlertPlaySound(EnumALertSoundType.sound2)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormAlertBox_Load")
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The check runs before the sound, so i values 0 to 3 each sound once.
        If i > 3 Then
            Timer1.Stop()
            Me.Close()
            Return
        End If
        FrmGisClientNew.AlertPlaySound(EnumALertSoundType.sound2)
         i += 1   
    End Sub
  
   
   
    Private Sub YnButtonCancelAlert_Click(sender As Object, e As EventArgs) Handles YnButtonCancelAlert.Click
        ' Unlike the other command buttons, this sends only tid, not vno.
        Call SendMsgToComm (EnumCommCmd.CancelAlert ,tid)
    End Sub

    Private Sub YnButtonCall_Click(sender As Object, e As EventArgs) Handles YnButtonCall.Click
        ' Call and listen differ only in the "3," or "1," placed before vno. Both send tid and the
        ' emergency phone setting.
        FrmMain.SendMsgToComm ("cmdlisten", "3,"& vno, tid & "," & My.Settings.appEmergencyPhone)
    End Sub

    Private Sub YnButtonListen_Click(sender As Object, e As EventArgs) Handles YnButtonListen.Click
        FrmMain.SendMsgToComm ("cmdlisten", "1,"& vno, tid & "," & My.Settings.appEmergencyPhone)
    End Sub

    Private Sub YnButtonTakePhoto_Click(sender As Object, e As EventArgs) Handles YnButtonTakePhoto.Click
        FrmMain.SendMsgToComm ("cmdtakephoto", tid ,CStr(0), 2, 0)
    End Sub

    Private Sub YnButtonCurrentPos_Click(sender As Object, e As EventArgs) Handles YnButtonCurrentPos.Click
        FrmGisClientNew.SetMapCenterByTid(tid, True)
    End Sub
End Class
