''' <summary>The track grid numbers its rows in the row headers, also after a sort.</summary>
Partial Public Class FrmTrack

    Private Sub DataGridViewTrack_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewTrack.RowsAdded
        For i As Integer = e.RowIndex To DataGridViewTrack.Rows.Count - 1
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewTrack, i)
        Next
    End Sub

    Private Sub DataGridViewTrack_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewTrack.Sorted
        WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewHeader(DataGridViewTrack)
    End Sub
End Class
