''' <summary>
''' Lists records in a grid and lets the user export them either to a text file, which is then
''' opened as a report, or to an Excel file. Export failures are logged as critical and are not
''' shown to the user.
''' </summary>
Public Class FormShowDetailsOil

    Private Sub 导出TXTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出TXTToolStripMenuItem.Click
        Try
            ' Now is formatted here and again on the next line, so the file text and the report
            ' name come from two clock reads and can differ by a second.
            Dim firstText As String = WindowsControlLibrary.ModuleExcel.ExportDataGridViewToTxtFile(Me.DataGridView1, Now.ToString("yyyyMMddHHmmss"))

            Functions.ShowReportTxt(firstText, Now.ToString("yyyyMMddHHmmss"))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "导出TXTToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub 导出EXCELToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出EXCELToolStripMenuItem.Click
        Try
            WindowsControlLibrary.ModuleExcel.ExportDataGridViewToExcel(Me.DataGridView1, Now.ToString("yyyyMMddHHmmss"), Now.ToString("yyyyMMddHHmmss"))

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "导出EXCELToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub DataGridView1_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGridView1.DataBindingComplete
        ' Runs after every bind, so the header display always follows the newly bound data.
        WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewHeader(DataGridView1)
    End Sub
End Class
