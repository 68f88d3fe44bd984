''' <summary>
''' The grids of the monitor window number their rows in the row headers: rows from a new one on
''' get their numbers (rows are often inserted at the top), and a sort numbers them all again.
''' </summary>
Partial Public Class FrmGisClientNew

    Private Sub DataGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewAlertMsg.RowsAdded, DataGridViewCmdLogList.RowsAdded, DataGridViewDisp.RowsAdded, DataGridViewDriverWorkLog.RowsAdded, DataGridViewFocusOne.RowsAdded, DataGridViewMsgList.RowsAdded, DataGridViewOffline.RowsAdded, DataGridViewOfflineReport.RowsAdded, DataGridViewSystemLog.RowsAdded
        Dim dgv As DataGridView = CType(sender, DataGridView)
        For i As Integer = e.RowIndex To dgv.Rows.Count - 1
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(dgv, i)
        Next
    End Sub

    Private Sub DataGridView_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewAlertMsg.Sorted, DataGridViewCmdLogList.Sorted, DataGridViewDisp.Sorted, DataGridViewDriverWorkLog.Sorted, DataGridViewMsgList.Sorted, DataGridViewOfflineReport.Sorted, DataGridViewSystemLog.Sorted
        WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewHeader(CType(sender, DataGridView))
    End Sub

End Class
