''' <summary>
''' The grids of the monitor window number their rows in the row headers: rows from a new one on
''' get their numbers (rows are often inserted at the top), and a sort numbers them all again.
''' </summary>
Partial Public Class FrmGisClientNew

    Private Sub DataGridViewAlertMsg_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewAlertMsg.RowsAdded
        For i As Integer = e.RowIndex To DataGridViewAlertMsg.Rows.Count - 1
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewAlertMsg, i)
        Next
    End Sub

    Private Sub DataGridViewCmdLogList_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewCmdLogList.RowsAdded
        For i As Integer = e.RowIndex To DataGridViewCmdLogList.Rows.Count - 1
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewCmdLogList, i)
        Next
    End Sub

    Private Sub DataGridViewDisp_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewDisp.RowsAdded
        For i As Integer = e.RowIndex To DataGridViewDisp.Rows.Count - 1
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewDisp, i)
        Next
    End Sub

    Private Sub DataGridViewDriverWorkLog_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewDriverWorkLog.RowsAdded
        For i As Integer = e.RowIndex To DataGridViewDriverWorkLog.Rows.Count - 1
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewDriverWorkLog, i)
        Next
    End Sub

    Private Sub DataGridViewFocusOne_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewFocusOne.RowsAdded
        For i As Integer = e.RowIndex To DataGridViewFocusOne.Rows.Count - 1
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewFocusOne, i)
        Next
    End Sub

    Private Sub DataGridViewMsgList_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewMsgList.RowsAdded
        For i As Integer = e.RowIndex To DataGridViewMsgList.Rows.Count - 1
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewMsgList, i)
        Next
    End Sub

    Private Sub DataGridViewOffline_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewOffline.RowsAdded
        For i As Integer = e.RowIndex To DataGridViewOffline.Rows.Count - 1
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewOffline, i)
        Next
    End Sub

    Private Sub DataGridViewOfflineReport_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewOfflineReport.RowsAdded
        For i As Integer = e.RowIndex To DataGridViewOfflineReport.Rows.Count - 1
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewOfflineReport, i)
        Next
    End Sub

    Private Sub DataGridViewSystemLog_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewSystemLog.RowsAdded
        For i As Integer = e.RowIndex To DataGridViewSystemLog.Rows.Count - 1
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewSystemLog, i)
        Next
    End Sub

    Private Sub DataGridViewAlertMsg_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewAlertMsg.Sorted
        WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewHeader(DataGridViewAlertMsg)
    End Sub

    Private Sub DataGridViewCmdLogList_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewCmdLogList.Sorted
        WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewHeader(DataGridViewCmdLogList)
    End Sub

    Private Sub DataGridViewDisp_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewDisp.Sorted
        WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewHeader(DataGridViewDisp)
    End Sub

    Private Sub DataGridViewDriverWorkLog_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewDriverWorkLog.Sorted
        WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewHeader(DataGridViewDriverWorkLog)
    End Sub

    Private Sub DataGridViewMsgList_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewMsgList.Sorted
        WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewHeader(DataGridViewMsgList)
    End Sub

    Private Sub DataGridViewOfflineReport_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewOfflineReport.Sorted
        WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewHeader(DataGridViewOfflineReport)
    End Sub

    Private Sub DataGridViewSystemLog_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewSystemLog.Sorted
        WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewHeader(DataGridViewSystemLog)
    End Sub

End Class
