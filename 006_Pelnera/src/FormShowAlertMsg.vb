' Lists alert messages in a grid. On load, the batch-related columns are shown or hidden according
' to the current user's BatchAlert setting. Clicking a row centers the GIS client map on that
' row's coordinates, and each data binding renumbers the row headers. Menu items export the grid
' to Excel or to a text file. Handler errors are logged as critical instead of being raised.
Imports WindowsControlLibrary

Public Class FormShowAlertMsg

  Private Sub FormShowAlertMsg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      ' One flag controls all five batch columns, so they appear or disappear as a group.
      Dim doBatchAlert As Boolean = My.Forms.FrmMain.UserInfo.BatchAlert
      With AlertMsgDataGridView
        .Columns("IsBatched").Visible = doBatchAlert
        .Columns("WhoBatch").Visible = doBatchAlert
        .Columns("BatchDate").Visible = doBatchAlert
        .Columns("BatchDetails").Visible = doBatchAlert
        .Columns("BatchCsnName").Visible = doBatchAlert
      End With

    Catch ex As Exception
      My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormShowAlertMsg_Load")
    End Try
  End Sub

  Private Sub AlertMsgDataGridView_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles AlertMsgDataGridView.CellClick
    Dim Lng As Single
    Dim Lat As Single
    Try
      ' A RowIndex of -1 is the column header row, which has no data cells to read.
      If e.RowIndex = -1 Then
        Exit Sub
      End If
      With AlertMsgDataGridView.Rows(e.RowIndex)
        Lng = CType(.Cells("Longtitude").Value, Single)
        Lat = CType(.Cells("Latitude").Value, Single)
      End With
      ' A zero in either coordinate means no location, so a row with Lng 0 and Lat 31.2 leaves the
      ' map unchanged.
      If Lng <> 0 And Lat <> 0 Then
        MapCenter(Lng, Lat, My.Forms.FrmGisClientNew.GMapMain, True)
      End If
    Catch ex As Exception
      My.Application.Log.WriteException(ex, TraceEventType.Critical, "AlertMsgDataGridView_CellClick")
    End Try
  End Sub

  Private Sub AlertMsgDataGridView_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles AlertMsgDataGridView.DataBindingComplete
    Try
      For Each r As DataGridViewRow In AlertMsgDataGridView.Rows
        ' Header numbers are 1-based, so row index 0 shows "1". They are recomputed after every
        ' binding so they match the current rows.
        r.HeaderCell.Value = (r.Index + 1).ToString
      Next
    Catch ex As Exception
      My.Application.Log.WriteException(ex, TraceEventType.Critical, "AlertMsgDataGridView_DataBindingComplete")
    End Try
  End Sub

  Private Sub 导出EXCELToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出EXCELToolStripMenuItem.Click
    ExportDataGridViewToExcel(AlertMsgDataGridView, Me.Text & "报警信息", Me.Text & "报警信息")
  End Sub

  Private Sub 导出TXTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出TXTToolStripMenuItem.Click
    Dim retFilename As String
    ' The returned file name is passed on so the text file just written is then displayed.
    retFilename = ExportDataGridViewToTxtFile(AlertMsgDataGridView, Me.Text & "报警信息")
    ShowReportTxt(retFilename, "报警信息")
  End Sub

End Class
