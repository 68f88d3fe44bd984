' Collects per-vehicle report records into a grid and lets the user export them. The download
' button sets the position window's command type and time range and shows it; each vehicle's
' records then arrive through BatchExtendReportAdd. That method hands them to the thread pool, and
' the pool thread passes them back to the UI thread before rows are added. The two private fields
' are shared by the download button, the row-adding method and the closing handler, which together
' hold the form open until the batches are in. The month-report button instead sends a request
' through the main form, and the menu items write the grid out.
Imports WindowsControlLibrary
Imports CommonDll
Public Class FormExtendReport
    '委托声明
    Public Delegate Sub DelegateBatchExtendReportAddThread(ByVal p As Object) '添加所有车的卡包数据，线程
    Private Delegate Sub DelegateBatchReportMapInvoke() '批量回放的时候，多有数据都循环完了
    ''' <summary>
    ''' Only the download button sets this, and nothing sets it back to False, so the closing check
    ''' applies to every later user close as well.
    ''' </summary>
    Private _downloadStarted As Boolean = False
    ''' <summary>
    ''' Counts the batches handled since the last download click; a batch with no records still
    ''' counts once, because the increment comes before the row loop.
    ''' </summary>
    Private _batchesReceived As Integer = 0

    Private Sub FormReport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Select Case e.CloseReason
                Case System.Windows.Forms.CloseReason.UserClosing
                    ' Only a user close is held back. Once a download has been started, the form stays
                    ' open while fewer vehicle batches have come back than vehicles checked in the
                    ' position window; a vehicle with no records comes back as an empty batch.
                    If _downloadStarted AndAlso _batchesReceived < FrmPosition.GetCheckedCount Then
                        ' Cancelling keeps the form open; other close reasons are not checked and
                        ' pass through.
                        e.Cancel = True
                    End If
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FormReport_FormClosing")
        End Try
    End Sub

    Private Sub FormReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The same user right is applied again after every batch arrives.
            ButtonDownLoad.Enabled = UserInfo.ExtendReport


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FormReport_Load")
        End Try

    End Sub

    ''' <summary>
    '''单台车里程下载
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonDownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDownLoad.Click
        Try
            Dim s1 As String = Me.UserControlDateTimePickerExtendReport.StartTimeString  '获取到开始时间的字符串
            Dim s2 As String = Me.UserControlDateTimePickerExtendReport.EndTimeString  '获取到结束时间的字符串
            ' Clearing the grid and the batch count means a user close is refused again until every
            ' checked vehicle's batch of the new download has come back.
            DataGridViewTotal.Rows.Clear()
            _batchesReceived = 0
            _downloadStarted = True

            ' The position window is reused, so its caption, command type and time range are
            ' overwritten on each click; FrmMain is passed as owner only when the window is not
            ' already showing.
            With FrmPosition
                .Text = "报表数据下载"
                .CmdType = EnumCommCmd.CommExtendReport
                .StartTime = Me.UserControlDateTimePickerExtendReport.StartTime
                .EndTime = Me.UserControlDateTimePickerExtendReport.EndTime
                If .Visible = False Then
                    .Show(FrmMain)
                Else
                    .Show()
                End If

            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonDownLoad_Click")
        End Try
    End Sub

    ''' <summary>
    '''所有车的里程
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="drBasicList"></param>
    ''' <remarks></remarks>
    Public Sub BatchExtendReportAdd(ByVal vno As String, ByVal vl As List(Of ClassVehicleInfo), ByVal drBasicList As List(Of ClassDayReportBasic))
        ' WaitCallback takes a single object, so the three arguments are packed in the order that
        ' BatchExtendReportAddThread reads back by index 0, 1 and 2.
        Dim p As Object = New Object() {vno, vl, drBasicList}
        ' Returns at once; rows appear later, in the order in which the batches reach the UI
        ' thread.
        System.Threading.ThreadPool.QueueUserWorkItem(New System.Threading.WaitCallback(AddressOf BatchExtendReportAddInovke), p)
    End Sub
    ''' <summary>
    ''' 1位置分页面数据获取完成，2数据返回，3开始按页面处理数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BatchExtendReportAddInovke(ByVal p As Object)
        ' From a pool thread InvokeRequired is True, so the work is posted to the UI thread
        ' without waiting. Wrapping p in a new array makes it the single argument instead of
        ' having it spread into three.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateBatchExtendReportAddThread(AddressOf BatchExtendReportAddThread), New Object() {p})
        Else
            BatchExtendReportAddThread(p)
        End If
    End Sub
    ''' <summary>
    ''' 1位置分页面数据获取完成，2数据返回，3开始按页面处理数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BatchExtendReportAddThread(ByVal p As Object)
        Try
            ' The count is raised before anything else, so even a batch that then throws still
            ' counts toward the close check.
            _batchesReceived += 1
            Dim vno As String = CStr(p(0))
            Dim vl As List(Of ClassVehicleInfo) = CType(p(1), List(Of ClassVehicleInfo))
            Dim drBasicList As List(Of ClassDayReportBasic) = CType(p(2), List(Of ClassDayReportBasic))

            Dim vGroupName As String = ModuleOther.GetVGroupByVno(vno, vl)
            ' Sorts the caller's list in place by start time ascending, so each vehicle's rows are
            ' in time order; the batches themselves are appended one after another.
            drBasicList.Sort(Function(a, b) a.startTime.CompareTo(b.startTime))
            For Each dr As ClassDayReportBasic In drBasicList
                With dr
                    ' The ten values must follow the grid's column order: group, vehicle number,
                    ' SubTime, start, end, then the distance, count, total, oil and speed figures.
                    DataGridViewTotal.Rows.Add(vGroupName, vno, .SubTime, .startTime, .endTime, .dayDistance, .dayAcccount, .totalDistance, .totalOil, .dayMaxSpeed)
                End With
            Next
            ' Shows the vehicle number of the most recent batch.
            LabelProgress.Text = "所有数据下载完成" & vno
            ButtonDownLoad.Enabled = UserInfo.ExtendReport
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchExtendReportAdd")
        End Try
    End Sub

    '开始下载地图数据的函数3
    Public Sub BatchReportMapThread()
        ' Uses the same pattern as BatchExtendReportAddInovke for a method with no arguments.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateBatchReportMapInvoke(AddressOf BatchReportMapInvoke))
        Else
            BatchReportMapInvoke()
        End If
    End Sub
    ''' <summary>
    ''' 到最后阶段的时候，没有调用，
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BatchReportMapInvoke()

    End Sub
    ''' <summary>
    ''' 月报表
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>给所有的车发月报统计信息</remarks>
    Private Sub ButtonMonthReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMonthReport.Click
        Try
            Dim s1 As String = Me.UserControlDateTimePickerExtendReport.StartTimeString  '获取到开始时间的字符串
            Dim s2 As String = Me.UserControlDateTimePickerExtendReport.EndTimeString  '获取到结束时间的字符串
            ' Only the grid is cleared; the batch count and download flag keep their values from
            ' the last download.
            DataGridViewTotal.Rows.Clear()

            ' & turns both times into strings, joined with a comma as the message payload.
            Dim str As String = Me.UserControlDateTimePickerExtendReport.StartTime & "," & Me.UserControlDateTimePickerExtendReport.EndTime
            FrmMain.GetTrAckFlag("cmdtrAckall")
            FrmMain.SendMsgToComm("vehicletrAckall", str)
            LabelProgress.Text = "正在下载数据..."
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonMonthReport_Click")
        End Try
    End Sub

    Private Sub DataGridViewTotal_RowsAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewTotal.RowsAdded
        Try
            ' e.RowIndex is the first of the newly added rows.
            DisplayDatagridViewRowHeader(DataGridViewTotal, e.RowIndex, "DataGridViewTotal_RowsAdded")

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DataGridViewTotal_RowsAdded")
        End Try
    End Sub

    ''' <summary>
    ''' 卡包数据保存：菜单保存
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripMenuItemSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSave.Click
        ExportDataGridViewToExcel(DataGridViewTotal, "统计报表", "统计报表")
    End Sub
    Private Sub 导出TXTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出TXTToolStripMenuItem.Click
        ' The text export returns the file name, which is then passed to the report viewer.
        Dim fn As String = ExportDataGridViewToTxtFile(DataGridViewTotal, "统计报表")
        Functions.ShowReportTxt(fn, "统计报表")
    End Sub

End Class
