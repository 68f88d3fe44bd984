' Downloads per-vehicle daily report records for a picked time range and shows them in one grid.
' The Download button sets up FrmPosition with the playback command and range. Each vehicle's
' result then comes in through BatchExtendReportAdd, is queued to the thread pool, and is moved
' onto the UI thread with BeginInvoke, where its rows are sorted and added. _downloadStarted and
' _batchesReceived tie the download click, the batch handler and the close check together. The
' month button sends a different command through FrmMain, and the menu items export the grid as
' Excel or text.
Imports System.Threading
Imports Newtonsoft.Json
Imports System.Windows.Forms.DataVisualization.Charting
Imports WindowsControlLibrary

Public Class FormExtendReport
    ''' <summary>
    ''' Matches BatchExtendReportAddThread, so BeginInvoke can call it with the packed argument
    ''' array.
    ''' </summary>
    Public Delegate Sub DelegateBatchExtendReportAddThread(ByVal p As Object)
    Private Delegate Sub DelegateBatchReportMapInvoke()
    ''' <summary>
    ''' Set by the first download click and not cleared anywhere in this form. After that, the close
    ''' check depends only on the batch count.
    ''' </summary>
    Private _downloadStarted As Boolean = False
    ''' <summary>
    ''' Counted once per batch handled on the UI thread. For example, with 3 vehicles checked and 2
    ''' batches in, a user close is cancelled.
    ''' </summary>
    Private _batchesReceived As Integer = 0

    'When window Close Cancel the Window  
    Private Sub FormReport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            Select Case e.CloseReason
                Case CloseReason.UserClosing
                    ' While a started download has received fewer vehicle batches than vehicles
                    ' checked in FrmPosition, a user close is cancelled so a running download keeps
                    ' its target window; every other close reason passes through.
                    If _downloadStarted AndAlso _batchesReceived < FrmPosition.GetCheckedCount Then
                        e.Cancel = True
                    End If

                ' These close reasons do nothing, so the form closes normally.
                Case CloseReason.ApplicationExitCall
                Case CloseReason.FormOwnerClosing
                Case CloseReason.MdiFormClosing
                Case CloseReason.TaskManagerClosing
                Case CloseReason.WindowsShutDown
                Case CloseReason.None
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormReport_FormClosing")
        End Try
    End Sub

    Private Sub FormReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The download button is usable only when the user's ExtendReport right is set.
            Me.ButtonDownLoad.Enabled = FrmMain.UserInfo.ExtendReport


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormReport_Load")
        End Try
    End Sub


    Private Sub ButtonDownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDownLoad.Click
        Try
            Dim starttimeString As String = UserControlDateTimePickerExtendReport.StartTimeString
            Dim endTimeString As String = UserControlDateTimePickerExtendReport.EndTimeString
            ' Clearing first keeps rows from an earlier range out of the new report, and the
            ' batch count the close check compares against is reset.
            Me.DataGridViewTotal.Rows.Clear()
            _batchesReceived = 0
            _downloadStarted = True
            ' FrmPosition gets the playback command and the picked range. It is shown with FrmMain
            ' as owner only when hidden; otherwise it is only brought back up.
            With FrmPosition
                .Text = "报表数据下载"
                .CmdType = EnumCommCmd.cmdtrAckvplayback
                .StartTime = UserControlDateTimePickerExtendReport.StartTime
                .EndTime = UserControlDateTimePickerExtendReport.EndTime
                If .Visible = False Then
                    .Show(FrmMain)
                Else
                    .Show()
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonDownLoad_Click")
        End Try
    End Sub

    ''' <summary>
    ''' The arguments are packed in the order 0 vno, 1 vehicle list, 2 report list, which must match
    ''' the unpacking in BatchExtendReportAddThread. Queuing lets the caller return at once.
    ''' </summary>
    Public Sub BatchExtendReportAdd(ByVal vno As String, ByVal vl As List(Of ClassVehicleInfo), ByVal drBasicList As List(Of ClassDayReportBasic))
        Dim p(2) As Object
        p(0) = vno
        p(1) = vl
        p(2) = drBasicList
        ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf BatchExtendReportAddInovke), p)
    End Sub

    Public Sub BatchExtendReportAddInovke(ByVal p As Object)
        ' On a pool thread InvokeRequired is true. The array is wrapped in a one-item Object() so
        ' it arrives as the single parameter p.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New FormExtendReport.DelegateBatchExtendReportAddThread(AddressOf BatchExtendReportAddThread), New Object() {(p)})
        Else
            BatchExtendReportAddThread(p)
        End If
    End Sub

    Public Sub BatchExtendReportAddThread(ByVal p As Object)
        Try
            ' The count goes up before any unpacking, so a batch that later throws still counts
            ' toward the close check.
            _batchesReceived += 1
            Dim vno As String = p(0)
            Dim vl As List(Of ClassVehicleInfo) = p(1)
            Dim drBasicList As List(Of ClassDayReportBasic) = p(2)
            Dim group As String = GetVGroupByVno(vno, vl)

            ' Sorts the caller's list in place by ascending startTime, so a vehicle's rows appear
            ' earliest first whatever order they arrived in.
            drBasicList.Sort(Function(a As ClassDayReportBasic, b As ClassDayReportBasic) a.startTime.CompareTo(b.startTime))

            For Each dl As ClassDayReportBasic In drBasicList
                With dl
                    ' The ten values are placed by position and must follow the grid's column
                    ' order.
                    DataGridViewTotal.Rows.Add(group, vno, .SubTime, .startTime, .endTime, .dayDistance, .dayAcccount, .totalDistance, .totalOil, .dayMaxSpeed)
                End With
            Next

            With Me
                ' Shows the completion text followed by the vehicle number of the latest batch, so
                ' the label changes with each batch.
                .LabelProgress.Text = "所有数据下载完成" & vno
                ' Re-enabled as soon as any one vehicle's batch has been added, for a user with the right.
                .ButtonDownLoad.Enabled = FrmMain.UserInfo.ExtendReport
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchExtendReportAdd")
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same BeginInvoke pattern without arguments, so a worker-thread caller does not wait
    ''' for the UI thread.
    ''' </summary>
    Public Sub BatchReportMapThread()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New FormExtendReport.DelegateBatchReportMapInvoke(AddressOf BatchReportMapInvoke))
        Else
            BatchReportMapInvoke()
        End If
    End Sub

    Public Sub BatchReportMapInvoke()
    End Sub

    Private Sub ButtonMonthReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMonthReport.Click
        Try
            Dim starttimeString As String = UserControlDateTimePickerExtendReport.StartTimeString
            Dim endTimeString As String = UserControlDateTimePickerExtendReport.EndTimeString
            Me.DataGridViewTotal.Rows.Clear()
            ' The range is sent as start and end joined by a comma. This path leaves
            ' _downloadStarted and the batch count untouched, so it does not affect the close
            ' check.
            Dim timeString As String = UserControlDateTimePickerExtendReport.StartTime & "," & UserControlDateTimePickerExtendReport.EndTime
            FrmMain.GetTrAckFlag("cmdtrAckall")
            FrmMain.SendMsgToComm("vehicletrAckall", timeString)
            Me.LabelProgress.Text = "正在下载数据..."
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonMonthReport_Click")
        End Try
    End Sub

    Private Sub DataGridViewTotal_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewTotal.RowsAdded
        Try
            ' Each newly added row index gets its header set as it arrives, including rows added
            ' by batches.
            DisplayDatagridViewRowHeader(DataGridViewTotal, e.RowIndex)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DataGridViewTotal_RowsAdded")
        End Try
    End Sub

    Private Sub ToolStripMenuItemSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSave.Click
        ExportDataGridViewToExcel(DataGridViewTotal, "统计报表", "统计报表")
    End Sub

    Private Sub 导出TXTToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 导出TXTToolStripMenuItem.Click
        ' The grid is turned into text first and then shown through Functions.ShowReportTxt under
        ' the same title.
        Dim strTxt As String = ExportDataGridViewToTxtFile(DataGridViewTotal, "统计报表")
        Functions.ShowReportTxt(strTxt, "统计报表")
    End Sub
End Class
