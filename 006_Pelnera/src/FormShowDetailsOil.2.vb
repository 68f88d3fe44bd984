' Exports the rows of DataGridView1 either to a text file, which is then shown as a report, or to
' Excel, naming each export with the current time as yyyyMMddHHmmss, and reapplies the grid
' headers whenever binding finishes.
Imports WindowsControlLibrary
Public Class FormShowDetailsOil
    Private Sub 导出TXTToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出TXTToolStripMenuItem.Click
        Try
            Dim strFile As String = ExportDataGridViewToTxtFile(DataGridView1, Now.ToString("yyyyMMddHHmmss"))
            ShowReportTxt(strFile, Now.ToString("yyyyMMddHHmmss"))
        Catch ex As Exception
            ' Failures are logged as Critical with the handler name and swallowed, so the form
            ' stays open and the user sees no error.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "导出TXTToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub 导出EXCELToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出EXCELToolStripMenuItem.Click
        Try
            ExportDataGridViewToExcel(DataGridView1, Now.ToString("yyyyMMddHHmmss"), Now.ToString("yyyyMMddHHmmss"))
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "导出EXCELToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub DataGridView1_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles DataGridView1.DataBindingComplete
        ' Runs after every binding, so headers are reapplied each time the data source changes.
        DisplayDatagridViewHeader(DataGridView1)
    End Sub
End Class
