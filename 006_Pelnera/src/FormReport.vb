' Shows a summary report in DataGridViewTotal for a range chosen in
' UserControlDateTimePickerReport. The download button puts the range and a trip-summary command
' on the shared FrmPosition form and shows it owned by FrmMain. Rows added to the grid get their
' headers set through ModulePublicFunction. _downloadStarted links the download to the closing
' handler, which checks rows received against FrmPosition's checked count. Most handlers log
' exceptions as critical instead of letting them escape.
Imports WindowsControlLibrary
Public Class FormReport

    ''' <summary>
    ''' Only the download button sets this, and nothing here resets it, so after a first download
    ''' every later user close is checked against the row count.
    ''' </summary>
    Private _downloadStarted As Boolean = False

    Private Sub FormReport_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Select Case e.CloseReason
                Case CloseReason.UserClosing
                    ' Once a download has been started, a user close is cancelled while fewer rows
                    ' have arrived than vehicles are checked. Other close reasons, such as the owner
                    ' or the application closing, are never blocked.
                    If _downloadStarted AndAlso Me.DataGridViewTotal.RowCount < FrmPosition.GetCheckedCount Then
                        e.Cancel = True
                    End If
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormReport_FormClosing")
        End Try
    End Sub

    Sub New()
        InitializeComponent()
    End Sub

    Private Sub FormReport_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Download is enabled only when the current user's NormalReport flag is true.
            Me.ButtonDownLoad.Enabled = FrmMain.UserInfo.NormalReport
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormReport_Load")
        End Try
    End Sub

    '下载数据
    Private Sub ButtonDownLoad_Click(sender As Object, e As EventArgs) Handles ButtonDownLoad.Click
        Try
            ' Stretches the label to the form's right edge, less a 10-pixel margin, before the
            ' period text goes into it.
            YLabelReportTime.Width = Me.Width - YLabelReportTime.Left - 10
            YLabelReportTime.Text = Me.UserControlDateTimePickerReport.ReportTotalString
            ' Clearing the grid before the flag is set means the closing check counts only rows
            ' from this download.
            Me.DataGridViewTotal.Rows.Clear()
            _downloadStarted = True
            With FrmPosition
                .Text = "报表数据下载"
                ' Command and range are set before Show, so FrmPosition has them when it appears.
                .CmdType = EnumCommCmd.CMD_TRACK_TRIP_SUMMARY
                .StartTime = Me.UserControlDateTimePickerReport.StartTime
                .EndTime = Me.UserControlDateTimePickerReport.EndTime
                .Show(FrmMain)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonDownLoad_Click")
        End Try
    End Sub

    '获取月报
    Private Sub ButtonMonthReport_Click(sender As Object, e As EventArgs)
        Try
            Me.DataGridViewTotal.Rows.Clear()
            ' Start and end times travel as one comma-joined string sent after the track flag is
            ' set.
            Dim str As String = Me.UserControlDateTimePickerReport.StartTime & "," & Me.UserControlDateTimePickerReport.EndTime
            FrmMain.GetTrAckFlag("cmdtrAckall")
            FrmMain.SendMsgToComm("vehicletrAckall", str)
            LabelProgress.Text = "正在下载数据..."
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonMonthReport_Click")
        End Try
    End Sub

    Private Sub DataGridViewTotal_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles DataGridViewTotal.RowsAdded
        Try
            ModulePublicFunction.DisplayDatagridViewRowHeader(Me.DataGridViewTotal, e.RowIndex)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DataGridViewTotal_RowsAdded")
        End Try
    End Sub

    Private Sub ToolStripMenuItemSave_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemSave.Click
        ExportDataGridViewToExcel(DataGridViewTotal, YLabelReportTime.Text, "统计报表")
    End Sub

    Private Sub 导出TXTToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出TXTToolStripMenuItem.Click
        ' The path returned by the text export goes straight to ShowReportTxt for display.
        Dim path As String = ExportDataGridViewToTxtFile(DataGridViewTotal, YLabelReportTime.Text)
        ShowReportTxt(path, "统计报表")
    End Sub
End Class
