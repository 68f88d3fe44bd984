Imports WindowsControlLibrary
Imports Serilog
Imports WindowsControlLibrary.Mapx
Imports System.Runtime.InteropServices
Imports MQTTnet.Client
Imports NetLibrary
Imports NetLibrary.Mapx
Imports Newtonsoft
Imports Newtonsoft.Json

Partial Public Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

#Region "mqtt透传"
#End Region

#Region "照片"

#End Region

    Friend WithEvents 出租叫车管理ToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' userInfo is assigned on every call, so an already open taxi-call window also gets the
    ''' current user.
    ''' </summary>
    Public Sub InitTaxiCall()
        Try
            ' The taxi-call window and its black list and denied vehicle windows read publicModule's user and vehicles.
            publicModule.UserInfo = UserInfo
            publicModule.vehiclelist = vehiclelist
            With FormTaxiCall
                ' Under Mono the dock splitters don't drag: the right pane gets the window's own width, or its 查询 lies out of reach.
                If Not .IsHandleCreated Then DockPanelMain.DockRightPortion = .Width
                If Not .IsHandleCreated Then .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.DockRight : .Show(DockPanelMain)
                .userInfo = UserInfo
            End With

        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InitTaxiCall")
        End Try
    End Sub

    Private Sub 出租叫车管理ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 出租叫车管理ToolStripMenuItem.Click
        InitTaxiCall()
    End Sub

#Region "其他变量"
#End Region
End Class
