Imports WindowsControlLibrary

''' <summary>
''' The 详细信息报表 document: 下载数据 asks FrmPosition for the vehicles and sends
''' "cmdmutidetailreport" with the period for each; FrmMain.CmdMultiDetailReport hands each
''' vehicle's positions over with BatchSMAdd, and the status line shows its progress.
''' </summary>
Public Class FormMultiDetailsReport
    Private Delegate Sub DelegateBatchSMAdd(ByVal sml As List(Of ClassSendMsg))

    Private Sub FormMultiDetailsReport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        With Me.DataGridViewDetails.Columns
            If .Count = 0 Then
                .Add("ColumnVno", "车牌号")
                .Add("ColumnTime", "时间")
                .Add("ColumnLng", "经度")
                .Add("ColumnLat", "纬度")
                .Add("ColumnSpeed", "速度")
                .Add("ColumnAngle", "方向")
            End If
        End With
    End Sub

    Public Sub BatchSMAdd(ByVal sml As List(Of ClassSendMsg))
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateBatchSMAdd(AddressOf BatchSMAdd), New Object() {sml})
            Exit Sub
        End If
        Try
            If Me.DataGridViewDetails.Columns.Count = 0 Then FormMultiDetailsReport_Load(Me, EventArgs.Empty)
            ' The rows of a vehicle come as messages handled each on its own thread, in no sure order.
            For Each sm As ClassSendMsg In sml.OrderBy(Function(m) m.MyRecDate)
                Me.DataGridViewDetails.Rows.Add(sm.Vno, sm.MyRecDate, sm.MyRecLongtitude, sm.MyRecLatitude, sm.MyRecSpeed, sm.MyRecAngel)
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchSMAdd")
        End Try
    End Sub

    '下载数据
    Private Sub ButtonDownLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonDownLoad.Click
        Try
            ' Each vehicle's answer adds its rows, so the grid is emptied once, here.
            Me.DataGridViewDetails.Rows.Clear()
            FrmPosition.ShowReportDownload(EnumCommCmd.cmdMutiDetailReport, Me.UserControlDateTimePickerReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonDownLoad_Click")
        End Try
    End Sub
End Class
