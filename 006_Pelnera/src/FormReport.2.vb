' Downloads a report for the period picked in UserControlDateTimePickerReport, shows the rows in
' DataGridViewTotal and exports them to Excel or a text file. ButtonDownLoad_Click clears the
' grid, sets _downloadStarted and hands the command and time range to FrmPosition, whose rows then
' fill the grid. FormClosing reads the flag and the row count to decide whether the user may close
' the form.
Imports CommonDll
Imports CommonDll.ClassMyLog
Imports WindowsControlLibrary

Public Class FormReport
    ''' <summary>
    ''' Set only in ButtonDownLoad_Click and never cleared here, so after the first download the
    ''' closing check stays armed for the life of the form.
    ''' </summary>
    Private _downloadStarted As Boolean = False
    Private Sub FormReport_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            Select Case e.CloseReason
                Case CloseReason.UserClosing
                    ' Once a download has been started, the user cannot close the window while the
                    ' grid holds fewer rows than FrmPosition.GetCheckedCount; closes for any other
                    ' reason are not blocked.
                    If _downloadStarted AndAlso Me.DataGridViewTotal.RowCount < FrmPosition.GetCheckedCount Then
                        e.Cancel = True
                    End If
            End Select
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "FormReport_FormClosing")
        End Try
    End Sub

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    Private Sub FormReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.ButtonDownLoad.Enabled = UserInfo.NormalReport
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "FormReport_Load")
        End Try
    End Sub   
    Private Sub ButtonDownLoad_Click(sender As Object, e As EventArgs) Handles ButtonDownLoad.Click
        Try
            '下载数据
            Me.YLabelReportTime.Width = Me.Width - Me.YLabelReportTime.Left - 10
            Me.YLabelReportTime.Text = Me.UserControlDateTimePickerReport.ReportTotalString
            ' Clearing first means the row count compared in FormClosing counts only rows from
            ' this download.
            Me.DataGridViewTotal.Rows.Clear()
            _downloadStarted = True
            With FrmPosition
                .Text = "报表数据下载"
                .CmdType = 1045
                .StartTime = Me.UserControlDateTimePickerReport.StartTime
                .EndTime = Me.UserControlDateTimePickerReport.EndTime
                .Show(FrmMain)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ButtonDownLoad_Click")
        End Try
    End Sub

    Private Sub ButtonMonthReport_Click(sender As Object, e As EventArgs)
        Try
            Me.DataGridViewTotal.Rows.Clear()
            ' The query is the start and end times joined by one comma, in the order start, end.
            Dim QueryString As String = UserControlDateTimePickerReport.StartTime & "," & Me.UserControlDateTimePickerReport.EndTime
            FrmMain.GetTrAckFlag("cmdtrAckall")
            FrmMain.SendMsgToComm("vehicletrAckall", QueryString)
            Me.LabelProgress.Text = "正在下载数据..."
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ButtonMonthReport_Click")
        End Try
    End Sub

    Private Sub DataGridViewTotal_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles DataGridViewTotal.RowsAdded
        Try
            DisplayDatagridViewRowHeader(Me.DataGridViewTotal, e.RowIndex, "DataGridViewTotal_RowsAdded")
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "DataGridViewTotal_RowsAdded")
        End Try
    End Sub

    Private Sub ToolStripMenuItemSave_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemSave.Click
        ' The title comes from YLabelReportTime, so it shows the period of the last download, not
        ' the picker's current value.
        ExportDataGridViewToExcel(Me.DataGridViewTotal, Me.YLabelReportTime.Text, "统计报表")
    End Sub

    Private Sub 导出TXTToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出TXTToolStripMenuItem.Click
        Dim FileName As String = ExportDataGridViewToTxtFile(Me.DataGridViewTotal, Me.YLabelReportTime.Text)
        ' The path returned by the text export is passed straight to ShowReportTxt.
        ShowReportTxt(FileName, "统计报表")
    End Sub
End Class
