' Menu and click handlers for the main docking window, plus delegate signatures declared at the
' end. The handlers close the main TCP connection, run a batch end-of-service check over
' vehiclelist, ask the center for registered vehicles before opening the registration dialog, and
' dock the detail report as a document tab. The registration and report handlers use VB default
' form instances and check whether each form already exists, so a repeat click does not open a
' second copy.
Imports System.Net.Sockets
Imports WindowsControlLibrary
Imports System.Drawing.Imaging
Imports WeifenLuo.WinFormsUI.Docking
Imports WindowsControlLibrary.Mapx
Imports GMap.NET.WindowsForms

Partial Public Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    Private Sub 打开窗口ToolStripMenuItem_MouseLeave(sender As Object, e As EventArgs) Handles 打开窗口ToolStripMenuItem.MouseLeave
        ' Whenever the pointer leaves this item, its text color is set back to white.
        Me.打开窗口ToolStripMenuItem.ForeColor = System.Drawing.Color.White
    End Sub

    Private Sub ToolStripMenuItemDisconnect_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemDisconnect.Click
        With TcpClientMain
            .CloseConnect(True)

        End With
    End Sub

    Private Sub ToolStripMenuItemEndServeDate_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemEndServeDate.Click
        Try
            Dim from As FormEndServiceList = New FormEndServiceList()
            With from
                ' The returned count decides visibility: if it is 0 or negative, the form is never
                ' shown.
                Dim c As Integer = .BatchEndServeDate(vehiclelist)
                If c > 0 Then
                    .Show(Me)
                End If
            End With
        Catch ex As Exception
            ' Failures are only written to the application log at Critical level; the user sees
            ' nothing.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemEndServeDate_Click")
        End Try
    End Sub


    Private Sub 车辆注册ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 车辆注册ToolStripMenuItem.Click
        ' VB default instance, so it is the same form on every click while it stays open.
        Dim vehiclereg As FormRegVehicleInfo = FormRegVehicleInfo
        ' The screen lists the center's registered vehicles (vehicleRegInfolist), which the
        ' center sends on request.
        If vehiclereg.Created = False Then SendMsgToComm("cmdvreginfo,list", "")
        With vehiclereg
            .StartPosition = FormStartPosition.CenterScreen
            ' A dialog that is already created is not shown again; ShowDialog blocks until it
            ' closes.
            If .Created = False Then
                .ShowDialog()
            End If
        End With
    End Sub

    Private Sub 详细信息报表ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 详细信息报表ToolStripMenuItem.Click
        Try
            '如果窗口已经存在则不再创建
            Dim DetailsReport As FormMultiDetailsReport = FormMultiDetailsReport
            With DetailsReport
                ' The handle check keeps an already shown default instance from being docked a
                ' second time.
                If .IsHandleCreated = False Then
                    .ShowHint = DockState.Document
                    .Show(Me.DockPanelMain)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "详细信息报表ToolStripMenuItem_Click")
        End Try
    End Sub

    Private Delegate Sub DelegateSendToComm(ByVal cmdStr As String)
    Private Delegate Sub DelegateShowPhoto(ByVal o As Object)
    Delegate Sub DelegateList(ByVal t As List(Of NetLibrary.Mapx.MMapPoint))

    Private Delegate Sub DelegateInvokeLogin(ByVal canShowDialog As Boolean)
    Private Delegate Sub DelegateInvokeClose()

    Private Delegate Sub DelegateDoRecStr(ByVal myRecStr As [String])

End Class
