' Shows zone alert report rows in a grid, exports them to text or Excel, and opens the shared
' FrmPosition form to download report data for a chosen time range. Callers empty the grid with
' Clear and append rows with Add. Row headers are refreshed whenever rows are added or the grid is
' sorted. Errors are logged as critical and not rethrown.
Imports WindowsControlLibrary

Public Class FormZoneAlertReport

    Private Sub FormZoneAlertReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Sub Clear()
        Try

            Me.DataGridViewZoneAlertReport.Rows.Clear()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormZoneAlertReport_Clear")
        End Try
    End Sub
    ''' <summary>
    ''' Each row holds vno, the zone name, entry time, exit time, then zar's two time strings. The
    ''' zone name comes from InZoneAlert only when its type is the in-zone state. Otherwise
    ''' OutZoneAlert supplies the name and the entry column gets a fixed literal.
    ''' </summary>
    Public Sub Add(ByVal zar As ClassZoneAlertReport, ByVal vno As String)
        Try
            With Me.DataGridViewZoneAlertReport.Rows()
                If zar.InZoneAlert.ZoneAlertType = EnumZoneState.入区域 Then
                    .Add(vno, zar.InZoneAlert.ZoneName, zar.InZoneAlert.SystemTime, zar.OutZoneAlert.SystemTime, zar.ZoneInTimeString, zar.ZoneOutTimeString)
                Else
                    .Add(vno, zar.OutZoneAlert.ZoneName, "未知", zar.OutZoneAlert.SystemTime, zar.ZoneInTimeString, zar.ZoneOutTimeString)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormZoneAlertReport_Add")
        End Try
    End Sub
    Private Sub ButtonDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDownload.Click
        Try
            ' The command type and time range are set before Show, so they are in place when the
            ' form opens owned by FrmMain.
            With FrmPosition
                .Text = "报表数据下载"
                .CmdType = EnumCommCmd.ZoneAlertReport

                .StartTime = UserControlDateTimePicker1.StartTime
                .EndTime = UserControlDateTimePicker1.EndTime
                .Show(FrmMain)

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonDownload_Click")
        End Try
    End Sub

    Private Sub DataGridViewZoneAlertReport_RowsAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewZoneAlertReport.RowsAdded
        Try
            ' e.RowIndex is the first of the rows just added.
            DisplayDatagridViewRowHeader(Me.DataGridViewZoneAlertReport, e.RowIndex)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DataGridViewZoneAlertReport_RowsAdded")
        End Try
    End Sub

    Private Sub DataGridViewZoneAlertReport_Sorted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridViewZoneAlertReport.Sorted
        ' Sorting reorders every row, so the headers of the whole grid are redrawn.
        DisplayDatagridViewHeader(Me.DataGridViewZoneAlertReport)
    End Sub

    Private Sub 导出TXTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出TXTToolStripMenuItem.Click
        ' The export returns the path of the written file, which is then passed on to be shown.
        Dim sFile As String = ExportDataGridViewToTxtFile(DataGridViewZoneAlertReport, "区域报警统计")
        Functions.ShowReportTxt(sFile, "区域报警统计")
    End Sub

    Private Sub 导出EXCELToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出EXCELToolStripMenuItem.Click
        ExportDataGridViewToExcel(Me.DataGridViewZoneAlertReport, "区域报警统计", "区域报警统计")
    End Sub
End Class
