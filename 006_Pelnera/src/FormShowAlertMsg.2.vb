' Lists alarm messages in a grid and lets the user locate, number and export them. On load, the
' current user's BatchAlert flag decides whether the batch-processing columns are visible.
' Clicking a data row centres the GMapMain map of _frmGisClientNew on that row's coordinates. Row
' headers are renumbered after every data binding, and menu items export the grid to Excel or to a
' text file. The load, click and binding handlers log exceptions as critical instead of letting
' them propagate.
Imports System.Windows.Forms
Imports CommonDll
Imports WindowsControlLibrary

Public Class FormShowAlertMsg

    Private Sub FormShowAlertMsg_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            ' One flag controls all five batch columns, so they are shown or hidden together.
            Dim ShowAlleAlertBind = UserInfo.BatchAlert
            '报警信息列表-批处理
            With AlertMsgDataGridView
                .Columns("IsBatched").Visible = ShowAlleAlertBind
                .Columns("WhoBatch").Visible = ShowAlleAlertBind
                .Columns("BatchDate").Visible = ShowAlleAlertBind
                .Columns("BatchDetails").Visible = ShowAlleAlertBind
                .Columns("BatchCsnName").Visible = ShowAlleAlertBind
            End With
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "FormShowAlertMsg_Load")
        End Try
    End Sub

    '报警数据定位到地图地点
    Private Sub AlertMsgDataGridView_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles AlertMsgDataGridView.CellClick
        Try
            ' Clicking a column header gives a RowIndex of -1, and there is no data row to read.
            If e.RowIndex = -1 Then
                Exit Sub
            End If
            With AlertMsgDataGridView.Rows(e.RowIndex)
                ' Cell values convert implicitly to Single, so a null or non-numeric cell throws
                ' and the Catch logs it.
                Dim _Longtitude As Single = .Cells("Longtitude").Value
                Dim _Latitude As Single = .Cells("Latitude").Value
                ' A zero in either coordinate counts as no position, and the map stays where it
                ' is.
                If _Longtitude <> 0 And _Latitude <> 0 Then
                    Functions.MapCenter(_Longtitude, _Latitude, _frmGisClientNew.GMapMain, True)
                End If
            End With
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "AlertMsgDataGridView_CellClick")
        End Try
    End Sub

    '获取datagridview控件序列号
    Private Sub AlertMsgDataGridView_DataBindingComplete(sender As Object, e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles AlertMsgDataGridView.DataBindingComplete
        Try
            For Each t As DataGridViewRow In AlertMsgDataGridView.Rows
                ' Numbering is 1-based, so the row at Index 0 shows "1".
                t.HeaderCell.Value = (t.Index + 1).ToString()
            Next
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "AlertMsgDataGridView_DataBindingComplete")
        End Try
    End Sub
    '导出excel
    Private Sub 导出EXCELToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 导出EXCELToolStripMenuItem.Click
        ModuleExcel.ExportDataGridViewToExcel(AlertMsgDataGridView, Me.Text & "报警信息", Me.Text & "报警信息")
    End Sub
    '导出txt
    Private Sub 导出TXTToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 导出TXTToolStripMenuItem.Click
        ' The returned file path is passed straight to ShowReportTxt for display.
        Dim path = ModuleExcel.ExportDataGridViewToTxtFile(AlertMsgDataGridView, Me.Text & "报警信息")
        Call Functions.ShowReportTxt(path, "报警信息")
    End Sub
End Class
