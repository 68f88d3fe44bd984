' Shows vehicle reports (oil added and consumed, speed classes, running and stopped periods, ACC
' on and off, load-on) for data that other code places in this form's list properties. A report
' button fills the shared tmpDataTable with one row per record plus a totals row and binds it to
' DataGridViewTotal. For each row it queues the start and end coordinates with AddrManager, and it
' draws start and end column series for each vehicle in VnoList through BatchReportMap. Addresses
' come back later through AddrManager events and are written into the grid's position cells by row
' index, so those indexes must match the rows of the table that is bound at that moment. ReportSrc
' keeps the kind of the last chart drawn, and the tooltip handler uses it to format values; the
' download button sets up FrmPosition to fetch fresh data.
Imports WindowsControlLibrary
Imports WindowsControlLibrary.MyControls
Imports System.Threading
Public Class FormMutiReport
    ''' <summary>
    ''' The one table behind every report on this form: each Init method rebuilds its columns and
    ''' rows, the grid binds to this same instance, and BatchReportMap copies from it per vehicle.
    ''' </summary>
    Private tmpDataTable As New System.Data.DataTable

    Private Delegate Sub DelegateBatchReportMapInvoke()
    ''' <summary>
    ''' Supplies the oil and speed threshold values that ButtonDownLoad_Click passes to FrmPosition
    ''' as para3 and para4.
    ''' </summary>
    Private iniManager As ClassIniManager = New ClassIniManager("pelnera")
    ''' <summary>
    ''' Read only when ButtonLoadOn is clicked; the setter replaces the reference, so other code can
    ''' hand over a new list at any time before that click.
    ''' </summary>
    Private loadOnListValue As New List(Of ClassExtendInfoReport)
    Public Property LoadOnList As List(Of ClassExtendInfoReport)
    Get
        Return loadOnListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
        loadOnListValue = value
    End Set
    End Property
    Private LoadOnOrphantListValue As New List(Of ClassExtendInfoReport)
    Public Property LoadOnOrphantList As List(Of ClassExtendInfoReport)
    Get
        Return LoadOnOrphantListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
        LoadOnOrphantListValue = value
    End Set
    End Property

#Region "TabControlReportTable 表格处理函数"
    ''' <summary>
    ''' Set by the first download click and not reset anywhere in this file, so the close guard
    ''' applies for the rest of the form's life.
    ''' </summary>
    Private _downloadStarted As Boolean = False
    Private Sub FormReport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' If FrmPosition or the grid throws here, the error is logged and e.Cancel stays False, so
        ' the close goes ahead.
        Try
            Select Case e.CloseReason
                Case CloseReason.UserClosing
                    ' Once a download has been started, a close by the user is refused while the grid
                    ' has fewer rows than FrmPosition.GetCheckedCount. Closes for other reasons are
                    ' not blocked.
                    If _downloadStarted AndAlso Me.DataGridViewTotal.RowCount < FrmPosition.GetCheckedCount Then
                        e.Cancel = True
                    End If
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormReport_FormClosing")
        End Try
    End Sub

    Private Sub FormReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ButtonLoadOn takes its caption from settings, and DisplayReportName later copies that
        ' caption into the tab titles.
        Try
            Me.ButtonLoadOn.Text = My.Settings.appLoadOnHeader
            ' The period box, laid out wider under Mono, lies over 下载数据: the button stays on top, where it is clicked.
            Me.ButtonDownLoad.BringToFront()
            ' Clearing the columns leaves the grid empty until a report button binds tmpDataTable.
            Me.DataGridViewTotal.Columns.Clear()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormReport_Load")
        End Try
    End Sub

    Private Sub ButtonDownLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDownLoad.Click
        ' The four report managers on FrmMain are emptied before a new download so that records
        ' from the previous period do not mix with the new ones.
        Try
            FrmMain.accReportManager.Clear()
            FrmMain.oilReportManager.Clear()
            FrmMain.SpeedReportManager.Clear()
            FrmMain.LoadOnReportManager.Clear()
            _downloadStarted = True
            With FrmPosition
                .Text = "报表数据下载"
                .CmdType = EnumCommCmd.停车报表 '1081
                .StartTime = Me.UserControlDateTimePickerExtendReport.StartTime
                .EndTime = Me.UserControlDateTimePickerExtendReport.EndTime
                ' para3 and para4 are each two ini values joined by a comma; for example, oil add
                ' "5" and oil sub "3" give para3 = "5,3".
                .para3 = iniManager.ReadIniValue(ClassIniManager.EnumINI.oilAddValue) & "," & iniManager.ReadIniValue(ClassIniManager.EnumINI.oilSubValue)
                .para4 = iniManager.ReadIniValue(ClassIniManager.EnumINI.overSpeedValue) & "," & iniManager.ReadIniValue(ClassIniManager.EnumINI.lowSpeedValue)
                ' A hidden FrmPosition is shown with FrmMain as its owner; if it is already
                ' visible, Show is called again without an owner.
                If Not .Visible Then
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
    ''' Takes a single Object so that one delegate type can marshal both BatchExtendReportAddThread
    ''' and GetAddrInvoke onto the UI thread.
    ''' </summary>
    Public Delegate Sub DelegateBatchExtendReportAddThread(ByVal p As Object)
    ''' <summary>
    ''' Packs the three arguments into one Object array because a thread-pool work item takes a
    ''' single state object; the call returns at once and the UI work happens later.
    ''' </summary>
    Public Sub BatchExtendReportAdd(ByVal vno As String, ByVal vl As List(Of ClassVehicleInfo), ByVal drBasicList As List(Of ClassDayReportBasic))
        Dim p As Object = {vno, vl, drBasicList}
        ThreadPool.QueueUserWorkItem(AddressOf BatchExtendReportAddInovke, p)
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread, where InvokeRequired is True once the form has a handle;
    ''' BeginInvoke posts the work to the UI thread without making the pool thread wait.
    ''' </summary>
    Public Sub BatchExtendReportAddInovke(ByVal p As Object)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateBatchExtendReportAddThread(AddressOf BatchExtendReportAddThread), p)
        Else
            BatchExtendReportAddThread(p)
        End If
    End Sub

    ''' <summary>
    ''' Touches a control, so it must run on the UI thread; that is why it is reached through
    ''' BatchExtendReportAddInovke. Here it re-enables ButtonDownLoad.
    ''' </summary>
    Public Sub BatchExtendReportAddThread(ByVal p As Object)
        Try
            Me.ButtonDownLoad.Enabled = True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchExtendReportAdd")
        End Try
    End Sub

    Private Sub DataGridViewTotal_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGridViewTotal.DataBindingComplete
        ' Columns are regenerated from tmpDataTable on every rebind, so the header display is
        ' applied again after each binding.
        ModulePublicFunction.DisplayDatagridViewHeader(Me.DataGridViewTotal)
    End Sub

    Private Sub DataGridViewTotal_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewTotal.RowsAdded
        Try
            ' e.RowIndex is the first of the newly added rows; the row-header text is set from
            ' that index.
            ModulePublicFunction.DisplayDatagridViewRowHeader(Me.DataGridViewTotal, e.RowIndex)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DataGridViewTotal_RowsAdded")
        End Try
    End Sub

    Private Sub ToolStripMenuItemSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSave.Click
        ' The tab title stays empty until DisplayReportName runs, that is, until a report button
        ' has been clicked, so export is refused before any report is shown.
        If Me.ClassMyTabPageReportTable.Text.Length = 0 Then
            MsgBox("必须选择一项", MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' The tab title, such as "加油报表", is passed along with the grid to the Excel export.
        WindowsControlLibrary.ModuleExcel.ExportDataGridViewToExcel(Me.DataGridViewTotal, Me.ClassMyTabPageReportTable.Text, "")
    End Sub

    Private Sub 导出TXTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出TXTToolStripMenuItem.Click
        If Me.ClassMyTabPageReportTable.Text.Length = 0 Then
            MsgBox("必须选择一项", MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' The export returns the name of the file it wrote, and that name is then shown together
        ' with the report title.
        Dim fileName As String = WindowsControlLibrary.ModuleExcel.ExportDataGridViewToTxtFile(Me.DataGridViewTotal, Me.ClassMyTabPageReportTable.Text)
        Functions.ShowReportTxt(fileName, Me.ClassMyTabPageReportTable.Text)
    End Sub

    Private Sub ButtonOilAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOilAdd.Click
        ' The oil-added report uses only OilAddUnNormalList; the other oil lists go to the
        ' oil-consumed report.
        InitOilTmpDataTable(OilAddUnNormalList, EnumReportSrc.加油)
        DisplayReportName(Me.ButtonOilAdd)
    End Sub

    ''' <summary>
    ''' Builds both tab titles from the button caption; for example, a button "加油" gives "加油报表" and
    ''' "加油图". Setting the table tab title is also what lets the export menus proceed.
    ''' </summary>
    Public Sub DisplayReportName(ByVal btn As YNButton)
        Me.ClassMyTabPageReportTable.Text = String.Format("{0}报表", btn.Text)
        Me.ClassMyTabPageReportMap.Text = String.Format("{0}图", btn.Text)
    End Sub

    Public Sub InitOilTmpDataTableClms()
        Try
            With tmpDataTable
                ' Columns are rebuilt on every call because each report kind needs its own column
                ' set in the one shared table.
                .Columns.Clear()
                .Columns.Add("车牌号")
                .Columns.Add("开始油量")
                .Columns.Add("结束油量")
                .Columns.Add("总耗油")
                .Columns.Add("开始里程")
                .Columns.Add("结束里程")
                .Columns.Add("总里程")
                .Columns.Add("开始时间")
                .Columns.Add("结束时间")
                .Columns.Add("总时间")
                ' The two position columns are left empty when rows are built and are filled later
                ' by AddrManager_RecAddr as addresses arrive.
                .Columns.Add("开始位置")
                .Columns.Add("结束位置")
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitOilTmpDataTableClms")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the given response from AddrManager; the ers argument is not consulted, and any
    ''' error is logged.
    ''' </summary>
    Public Sub SetAddr(ByVal ers As EnumReportSrcAddr, ByVal addrRsp As ClassAddrRsp)
        Try
            AddrManager.Remove(addrRsp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetAddr")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the oil report. Each record becomes one row, and its oil, distance and time are added
    ''' to running totals. Its start and end coordinates are queued with AddrManager under the row's
    ''' index, and the charts are drawn before a final totals row is appended.
    ''' </summary>
    Public Sub InitOilTmpDataTable(ByVal extList As List(Of ClassExtendInfoReport), ByVal t As EnumReportSrc)
        Try
            InitOilTmpDataTableClms()
            tmpDataTable.Clear()
            Dim drChild As System.Data.DataRow
            Dim sumOil As Double = 0.0
            Dim sumDistance As Double = 0.0
            Dim sumTime As Integer = 0
            ' index equals the position of the row just added in tmpDataTable, so it is the grid
            ' row index that AddrManager_RecAddr later uses to place the address.
            Dim index As Integer = 0 '位置计数
            For Each a As ClassExtendInfoReport In extList
                drChild = tmpDataTable.NewRow()
                With drChild
                    .Item("车牌号") = a.PreExtendInfo.Vno
                    .Item("开始油量") = a.PreExtendInfo.CurrentOilStr
                    .Item("结束油量") = a.CurExtendInfo.CurrentOilStr
                    .Item("总耗油") = a.TotalOilStr
                    .Item("开始里程") = a.PreExtendInfo.CurrentDistanceStr
                    .Item("结束里程") = a.CurExtendInfo.CurrentDistanceStr
                    .Item("总里程") = a.TotalDistanceStr
                    ' The start time is written in a fixed format, while the end time uses the
                    ' default DateTime text for the current culture.
                    .Item("开始时间") = a.PreExtendInfo.SystemTime.ToString("yyyy-MM-dd HH:mm:ss")
                    .Item("结束时间") = a.CurExtendInfo.SystemTime.ToString
                    ' TotalTime is stored as a raw number here; only the totals row converts the
                    ' summed value to an hour string.
                    .Item("总时间") = a.TotalTime
                End With
                tmpDataTable.Rows.Add(drChild)
                '开始汇总
                sumOil += a.TotalOil
                sumDistance += a.TotalDistance
                sumTime += a.TotalTime
                '将开始位置和结束位置添加到列表
                AddrManager.Add(a.PreExtendInfo.MyRecLongtitude, a.PreExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.开始地址)
                AddrManager.Add(a.CurExtendInfo.MyRecLongtitude, a.CurExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.结束地址)
                index = index + 1
            Next
            ' Called after every coordinate for this report has been queued.
            AddrManager.Start()
            ' The chart is drawn before the totals row is added. The totals row has no 车牌号 value
            ' anyway, so the per-vehicle filter in BatchReportMap would skip it.
            BatchReportMap(extList, t)
            Dim drTotal As System.Data.DataRow = tmpDataTable.NewRow()
            ' Totals use two decimals; for example, row oils of 4.125 and 8.22 sum to 12.345,
            ' which is shown as "12.35".
            drTotal.Item("总耗油") = sumOil.ToString("F2")
            drTotal.Item("总里程") = sumDistance.ToString("F2")
            ' sumTime is a count of seconds, converted to an hour string for the totals row only.
            drTotal.Item("总时间") = NetLibrary.ModuleDate.ConvertSecondToHourStr(sumTime)
            tmpDataTable.Rows.Add(drTotal)
            ' Setting DataSource to Nothing first forces the grid to regenerate its columns for
            ' the new column set, even though the table object is the same.
            Me.DataGridViewTotal.DataSource = Nothing
            Me.DataGridViewTotal.DataSource = tmpDataTable
            ' The count includes the totals row, so three records show as "总数据量：4"; an empty list
            ' shows 1 and a totals row of zeros.
            Me.LabelProgress.Text = String.Format("总数据量：" & tmpDataTable.Rows.Count)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitOilTmpDataTable")
        End Try
    End Sub

    ''' <summary>
    ''' Filters by CurExtendInfo.Vno and returns a new list, empty when nothing matches; Nothing is
    ''' returned only when an exception is caught.
    ''' </summary>
    Public Function GetExtListByVno(ByVal vno As String, ByVal extList As List(Of ClassExtendInfoReport)) As List(Of ClassExtendInfoReport)
        Try
            Dim tmplv As New List(Of ClassExtendInfoReport)
            For Each a As ClassExtendInfoReport In extList
                If a.CurExtendInfo.Vno = vno Then
                    tmplv.Add(a)
                End If
            Next
            Return tmplv
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetExtListByVno")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Redraws the chart from scratch. It first finds one maximum across all records, so every
    ''' vehicle uses the same Y scale, then adds a start series and an end series for each vehicle
    ''' in VnoList. All series go into the single chart area "ChartAreaMain".
    ''' </summary>
    Public Sub BatchReportMap(ByVal extList As List(Of ClassExtendInfoReport), ByVal t As EnumReportSrc)
        Try
            With Me.ChartReportMap
                .Series.Clear()
            End With
            Dim vno As String
            Dim maxValue As Double
            Dim minValue As Double
            ' Each report kind is mapped to the kind GetMaxValue expects: oil kinds to 加油, ACC
            ' kinds to ACC开, run and stop to 行车, and the speed classes to 常速.
            Select Case t
                Case EnumReportSrc.加油, EnumReportSrc.耗油
                    GetMaxValue(extList, EnumReportSrc.加油, maxValue, minValue)
                Case EnumReportSrc.ACC关, EnumReportSrc.ACC开
                    GetMaxValue(extList, EnumReportSrc.ACC开, maxValue, minValue)
                Case EnumReportSrc.停车, EnumReportSrc.行车
                    GetMaxValue(extList, EnumReportSrc.行车, maxValue, minValue)
                Case EnumReportSrc.超速, EnumReportSrc.怠速, EnumReportSrc.常速
                    GetMaxValue(extList, EnumReportSrc.常速, maxValue, minValue)
            End Select
            ' Only vehicles listed in VnoList get chart series; a vehicle whose records are in
            ' extList but not in VnoList still appears in the grid but not in the chart.
            For Each vno In VnoList '需要统计的车辆号
                Dim tmplv As List(Of ClassExtendInfoReport) = GetExtListByVno(vno, extList) '根据vno把所有车辆的数据分离出来
                If tmplv Is Nothing Then Continue For
                ' Copy followed by Rows.Clear gives an empty table with the same columns, so the
                ' rows selected below can be imported with their column values intact.
                Dim dtByCar As System.Data.DataTable = tmpDataTable.Copy()
                dtByCar.Rows.Clear()
                ' Single quotes in the plate are doubled for the filter expression; for example,
                ' A'1 becomes 车牌号='A''1'. Rows with an empty plate, such as the totals row, do not
                ' match.
                Dim rows() As System.Data.DataRow = tmpDataTable.Select("车牌号='" & Replace(vno, "'", "''") & "'")
                For Each row As System.Data.DataRow In rows
                    dtByCar.ImportRow(row)
                Next
                CreateSingleReportMapChartArea(t, tmplv, "ChartAreaMain", vno, dtByCar, maxValue, minValue)
            Next
            ' ReportSrc is set only when the whole loop finishes without an exception; the tooltip
            ' handler reads it to format point values.
            Me.ReportSrc = t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchReportMap")
        End Try
    End Sub

    ''' <summary>
    ''' Adds two column series for one vehicle, named from the plate plus "start" and "end". The
    ''' start series takes its X from 开始时间 and the end series from 结束时间, and the Y column depends on
    ''' the report kind. The named chart area must already exist; its axes and cursors are set again
    ''' on every call. A plate repeated in VnoList makes Series.Add throw on the duplicate name, and
    ''' the error is logged here.
    ''' </summary>
    Public Sub CreateSingleReportMapChartArea(ByVal t As EnumReportSrc, ByVal extList As List(Of ClassExtendInfoReport), ByVal chartName As String, ByVal vno As String, ByVal dr As System.Data.DataTable, ByVal max As Double, ByVal min As Double)
        Try
            Dim sstart As String = vno & "start"
            Dim send As String = vno & "end"
            With Me.ChartReportMap
                Dim seriesStart As System.Windows.Forms.DataVisualization.Charting.Series = .Series.Add(sstart)
                With seriesStart
                    .ChartArea = chartName
                    .Legend = "Legend1"
                    .LegendText = vno & "开始值"
                End With
                Dim seriesEnd As System.Windows.Forms.DataVisualization.Charting.Series = .Series.Add(send)
                With seriesEnd
                    .ChartArea = chartName
                    .Legend = "Legend1"
                    .LegendText = vno & "结束值"
                End With
                Dim chartArea As System.Windows.Forms.DataVisualization.Charting.ChartArea
                chartArea = .ChartAreas(chartName)
                With chartArea.AxisX.MajorGrid '设置横向虚线
                    .LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
                    .LineColor = System.Drawing.Color.LightGray
                End With
                With chartArea.AxisY.MajorGrid '设置纵向虚线
                    .LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
                    .LineColor = System.Drawing.Color.LightGray
                End With
                With chartArea.AxisY2.MajorGrid '设置纵向虚线
                    .LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
                    .LineColor = System.Drawing.Color.DarkGray
                End With
                ' Lets the user place a cursor and select a range on both axes; together with the
                ' zoomable scale views below, this lets the user zoom into a crowded chart.
                With chartArea.CursorX '允许CURSOR
                    .AutoScroll = True
                    .IsUserEnabled = True
                    .IsUserSelectionEnabled = True
                    .AxisType = System.Windows.Forms.DataVisualization.Charting.AxisType.Primary
                    .IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
                End With
                With chartArea.CursorY '允许CURSOR
                    .AutoScroll = True
                    .IsUserEnabled = True
                    .IsUserSelectionEnabled = True
                    .AxisType = System.Windows.Forms.DataVisualization.Charting.AxisType.Primary
                    .IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
                End With
                chartArea.AxisX.ScaleView.Zoomable = True  'X轴使能缩放
                chartArea.AxisX.ScrollBar.IsPositionedInside = True '滚动条在内部
                chartArea.AxisX.ScrollBar.ButtonStyle = System.Windows.Forms.DataVisualization.Charting.ScrollBarButtonStyles.All
                chartArea.AxisX.ScrollBar.ButtonColor = Color.Gray
                chartArea.AxisY.ScaleView.Zoomable = True  'Y轴使能缩放
                chartArea.AxisY.ScrollBar.IsPositionedInside = True '滚动条在内部
                chartArea.AxisY.ScrollBar.ButtonStyle = System.Windows.Forms.DataVisualization.Charting.ScrollBarButtonStyles.All
                chartArea.AxisY.ScrollBar.ButtonColor = Color.Gray
                chartArea.AxisX.IntervalAutoMode = DataVisualization.Charting.IntervalAutoMode.VariableCount
                ' Labels are spaced two days apart on the X axis; the variable-count auto mode
                ' above lets the chart adjust that spacing.
                chartArea.AxisX.Interval = 2

                chartArea.AxisX.IntervalOffset = 0
                chartArea.AxisX.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Days
                chartArea.AxisX.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
                chartArea.AxisX.Title = "时间"
                chartArea.AxisX.ToolTip = "开始时间"
                Dim SeriesStartValue = .Series(sstart)
                SeriesStartValue.XAxisType = DataVisualization.Charting.AxisType.Primary
                SeriesStartValue.YAxisType = DataVisualization.Charting.AxisType.Primary
                SeriesStartValue.XValueType = DataVisualization.Charting.ChartValueType.DateTime
                SeriesStartValue.ChartType = DataVisualization.Charting.SeriesChartType.Column
                ' ACC, run and stop reports plot the 总时间 seconds, speed reports plot the start
                ' speed, and oil reports plot 总耗油, so both oil series show the same value, once at
                ' the start time and once at the end time.
                Select Case t
                    Case EnumReportSrc.ACC开, EnumReportSrc.ACC关
                        SeriesStartValue.YValueType = DataVisualization.Charting.ChartValueType.Int32

                        ' Points are bound to the rows of this vehicle's table only, with 开始时间 as
                        ' X and the chosen column as Y.
                        SeriesStartValue.Points.DataBind(dr.Select(), "开始时间", "总时间", String.Empty)
                        ' These tooltip keywords are filled in by the chart, but
                        ' ChartReportMap_GetToolTipText then replaces the text with its own
                        ' format.
                        SeriesStartValue.ToolTip = String.Format("时间{0},时间{1},{2}", "#VALX", "#VAL", "#INDEX")
                    Case EnumReportSrc.超速, EnumReportSrc.怠速, EnumReportSrc.常速
                        SeriesStartValue.YValueType = DataVisualization.Charting.ChartValueType.Int32
                        ' 开始速度 exists only in the table built by InitSpeedTmpDataTableClms, so the
                        ' speed kinds need that table to be the one currently bound.
                        SeriesStartValue.Points.DataBind(dr.Select(), "开始时间", "开始速度", String.Empty)
                        SeriesStartValue.ToolTip = String.Format("时间{0},速度{1},{2}", "#VALX", "#VAL", "#INDEX")
                    Case EnumReportSrc.加油, EnumReportSrc.耗油
                        SeriesStartValue.YValueType = DataVisualization.Charting.ChartValueType.Single
                        SeriesStartValue.Points.DataBind(dr.Select(), "开始时间", "总耗油", String.Empty)
                        SeriesStartValue.ToolTip = String.Format("时间{0},油耗{1}升,{2}", "#VALX", "#VAL", "#INDEX")
                    Case EnumReportSrc.停车, EnumReportSrc.行车
                        SeriesStartValue.YValueType = DataVisualization.Charting.ChartValueType.Int32
                        SeriesStartValue.Points.DataBind(dr.Select(), "开始时间", "总时间", String.Empty)
                        SeriesStartValue.ToolTip = String.Format("时间{0},时长{1},{2}", "#VALX", "#VAL", "#INDEX")
                End Select
                SeriesStartValue.XValueMember = "开始时间"
                Dim SeriesEndValue = .Series(send)
                SeriesEndValue.XAxisType = DataVisualization.Charting.AxisType.Primary
                SeriesEndValue.YAxisType = DataVisualization.Charting.AxisType.Primary
                SeriesEndValue.XValueType = DataVisualization.Charting.ChartValueType.DateTime
                SeriesEndValue.ChartType = DataVisualization.Charting.SeriesChartType.Column
                Select Case t
                    Case EnumReportSrc.ACC开, EnumReportSrc.ACC关
                        SeriesEndValue.YValueType = DataVisualization.Charting.ChartValueType.Int32
                        SeriesEndValue.Points.DataBind(dr.Select(), "结束时间", "总时间", String.Empty)
                        SeriesEndValue.ToolTip = String.Format("时间{0},时长{1},{2}", "#VALX", "#VAL", "#INDEX")
                    Case EnumReportSrc.超速, EnumReportSrc.怠速, EnumReportSrc.常速
                        SeriesEndValue.YValueType = DataVisualization.Charting.ChartValueType.Int32
                        SeriesEndValue.Points.DataBind(dr.Select(), "结束时间", "结束速度", String.Empty)
                        SeriesEndValue.ToolTip = String.Format("时间{0},速度{1},{2}", "#VALX", "#VAL", "#INDEX")
                    Case EnumReportSrc.加油, EnumReportSrc.耗油
                        SeriesEndValue.YValueType = DataVisualization.Charting.ChartValueType.Single
                        SeriesEndValue.Points.DataBind(dr.Select(), "结束时间", "总耗油", String.Empty)
                        SeriesEndValue.ToolTip = String.Format("时间{0},油耗{1}升,{2}", "#VALX", "#VAL", "#INDEX")
                    Case EnumReportSrc.停车, EnumReportSrc.行车
                        SeriesEndValue.YValueType = DataVisualization.Charting.ChartValueType.Int32
                        SeriesEndValue.Points.DataBind(dr.Select(), "结束时间", "总时间", String.Empty)
                        SeriesEndValue.ToolTip = String.Format("时间{0},时长{1},{2}", "#VALX", "#VAL", "#INDEX")
                End Select
                SeriesEndValue.XValueMember = "结束时间"

                With chartArea
                    ' Axis title and tooltip follow the same grouping of report kinds as the
                    ' series binding above.
                    Select Case t
                        Case EnumReportSrc.加油, EnumReportSrc.耗油
                            .AxisY.Title = "油耗"
                            .AxisY.ToolTip = "总耗油"
                        Case EnumReportSrc.ACC开, EnumReportSrc.ACC关
                            .AxisY.Title = "时长"
                            .AxisY.ToolTip = "总时间"
                        Case EnumReportSrc.超速, EnumReportSrc.怠速, EnumReportSrc.常速
                            .AxisY.Title = "速度"
                            .AxisY.ToolTip = "开始速度"
                        Case EnumReportSrc.停车, EnumReportSrc.行车
                            .AxisY.Title = "时长"
                            .AxisY.ToolTip = "总时间"
                    End Select
                    ' The Y axis always starts at 0, so negative values fall below the visible
                    ' range.
                    .AxisY.Minimum = 0
                    ' The shared maximum plus one is rounded to a whole number as text and
                    ' converted back to Double; for example, max 12.4 gives 13.4, then "13", then
                    ' 13, and max 12.6 gives "14". Both Y axes get the same range.
                    .AxisY.Maximum = (max + 1).ToString("f0")

                    .AxisY2.Minimum = 0
                    .AxisY2.Maximum = (max + 1).ToString("f0")
                End With
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CreateSingleReportMapChartArea")
        End Try
    End Sub

    ''' <summary>
    ''' Scans the records for the largest and smallest oil, speed or time value, depending on
    ''' reportSrc. max starts at 0, so it is never below 0, while min takes the first value and then
    ''' anything smaller. For example, TotalOil values 3.5, 8.2 and 1.0 give max 8.2 and min 1.0,
    ''' and an empty list gives 0 and 0. If an exception occurs, the ByRef outputs keep whatever the
    ''' caller passed in.
    ''' </summary>
    Public Sub GetMaxValue(ByVal extList As List(Of ClassExtendInfoReport), ByVal reportSrc As EnumReportSrc, ByRef maxValue As Double, ByRef minValue As Double)
        Try
            Dim max As Double = 0
            Dim min As Double = 0
            For i As Integer = 0 To extList.Count - 1
                Select Case reportSrc
                    Case EnumReportSrc.加油, EnumReportSrc.耗油
                        If extList(i).TotalOil > max Then
                            max = extList(i).TotalOil
                        End If
                        If i = 0 Then
                            min = extList(i).TotalOil
                        End If
                        If extList(i).TotalOil < min Then
                            min = extList(i).TotalOil
                        End If
                    Case EnumReportSrc.超速, EnumReportSrc.怠速, EnumReportSrc.常速
                        If extList(i).TotalSpeed > max Then
                            max = extList(i).TotalSpeed
                        End If
                        If i = 0 Then
                            min = extList(i).TotalSpeed
                        End If
                        If extList(i).TotalSpeed < min Then
                            min = extList(i).TotalSpeed
                        End If
                    Case EnumReportSrc.停车, EnumReportSrc.行车, EnumReportSrc.ACC开, EnumReportSrc.ACC关
                        If extList(i).TotalTime > max Then
                            max = extList(i).TotalTime
                        End If
                        If i = 0 Then
                            min = extList(i).TotalTime
                        End If
                        If extList(i).TotalTime < min Then
                            min = extList(i).TotalTime
                        End If
                End Select
            Next
            maxValue = max
            minValue = min
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMaxValue")
        End Try
    End Sub
#End Region

#Region "TabControlSpeed表格处理函数"
    ''' <summary>
    ''' Same base columns as the ACC table plus the two speed columns, which the chart binds to for
    ''' the speed classes.
    ''' </summary>
    Public Sub InitSpeedTmpDataTableClms()
        Try
            With tmpDataTable
                .Columns.Clear()
                .Columns.Add("车牌号")
                .Columns.Add("开始里程")
                .Columns.Add("结束里程")
                .Columns.Add("总里程")
                .Columns.Add("开始时间")
                .Columns.Add("结束时间")
                .Columns.Add("总时间")
                .Columns.Add("开始位置")
                .Columns.Add("结束位置")
                .Columns.Add("开始速度")
                .Columns.Add("结束速度")
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitSpeedTmpDataTableClms")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the speed, run and stop reports. Unlike the oil table it records speeds and no oil,
    ''' and it binds the grid before adding the totals row; the bound table still receives that row.
    ''' The chart is drawn after the totals row is added.
    ''' </summary>
    Public Sub InitSpeedTmpDataTable(ByVal extList As List(Of ClassExtendInfoReport), ByVal t As EnumReportSrc)
        Try
            InitSpeedTmpDataTableClms()
            tmpDataTable.Clear()
            Dim index As Integer = 0
            Dim sumDistance As Double = 0.0
            Dim sumTime As Integer = 0
            For Each a As ClassExtendInfoReport In extList
                Dim drChild As System.Data.DataRow = tmpDataTable.NewRow()
                drChild.Item("车牌号") = a.PreExtendInfo.Vno
                drChild.Item("开始里程") = a.PreExtendInfo.CurrentDistanceStr
                drChild.Item("结束里程") = a.CurExtendInfo.CurrentDistanceStr
                drChild.Item("总里程") = a.TotalDistanceStr
                ' Start and end times go in as DateTime values; the columns are untyped, so the
                ' stored text follows the current culture.
                drChild.Item("开始时间") = a.PreExtendInfo.SystemTime
                drChild.Item("结束时间") = a.CurExtendInfo.SystemTime
                drChild.Item("总时间") = a.TotalTime
                drChild.Item("开始速度") = a.PreExtendInfo.MyRecSpeed
                drChild.Item("结束速度") = a.CurExtendInfo.MyRecSpeed
                '开始汇总
                sumDistance += a.TotalDistance
                sumTime += a.TotalTime
                tmpDataTable.Rows.Add(drChild)
                '将开始位置和结束位置添加到列表
                AddrManager.Add(a.PreExtendInfo.MyRecLongtitude, a.PreExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.开始地址)
                AddrManager.Add(a.CurExtendInfo.MyRecLongtitude, a.CurExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.结束地址)
                index = index + 1

            Next
            AddrManager.Start()
            With Me.DataGridViewTotal
                .DataSource = Nothing
                .DataSource = tmpDataTable
            End With
            Dim drTotal As System.Data.DataRow = tmpDataTable.NewRow()
            drTotal.Item("总里程") = sumDistance.ToString("F2")
            drTotal.Item("总时间") = NetLibrary.ModuleDate.ConvertSecondToHourStr(sumTime)
            tmpDataTable.Rows.Add(drTotal)
            ' Only the speed classes and run or stop draw a chart; for any other kind the series
            ' from the previous report stay in the chart.
            Select Case t
                Case EnumReportSrc.超速, EnumReportSrc.怠速, EnumReportSrc.常速
                    BatchReportMap(extList, t)
                Case EnumReportSrc.停车, EnumReportSrc.行车
                    BatchReportMap(extList, t)
            End Select
            Me.LabelProgress.Text = String.Format("总数据量：" & tmpDataTable.Rows.Count)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitSpeedTmpDataTable")
        End Try
    End Sub
#End Region

#Region "TabControlAcc 表格处理函数"
    ''' <summary>
    ''' Same column set as InitLoadOnDataTableClms: distances, times and positions, with no oil or
    ''' speed columns.
    ''' </summary>
    Public Sub InitAccTmpDataTableClms()
        Try
            With tmpDataTable
                .Columns.Clear()
                .Columns.Add("车牌号")
                .Columns.Add("开始里程")
                .Columns.Add("结束里程")
                .Columns.Add("总里程")
                .Columns.Add("开始时间")
                .Columns.Add("结束时间")
                .Columns.Add("总时间")
                .Columns.Add("开始位置")
                .Columns.Add("结束位置")
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitAccTmpDataTableClms")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the ACC on and off reports: rows, address queueing and totals as in the other
    ''' builders, then binds the grid and draws the chart, with the totals row already in place.
    ''' </summary>
    Public Sub InitAccTmpDataTable(ByVal extList As List(Of ClassExtendInfoReport), ByVal T As EnumReportSrc)
        Try
            InitAccTmpDataTableClms()
            tmpDataTable.Clear()
            Dim index As Integer = 0
            Dim sumDistance As Double = 0.0
            Dim sumTime As Integer = 0
            For Each a As ClassExtendInfoReport In extList
                Dim drChild As System.Data.DataRow = tmpDataTable.NewRow()
                drChild.Item("车牌号") = a.PreExtendInfo.Vno
                drChild.Item("开始里程") = a.PreExtendInfo.CurrentDistanceStr
                drChild.Item("结束里程") = a.CurExtendInfo.CurrentDistanceStr
                drChild.Item("总里程") = a.TotalDistanceStr
                drChild.Item("开始时间") = a.PreExtendInfo.SystemTime
                drChild.Item("结束时间") = a.CurExtendInfo.SystemTime
                drChild.Item("总时间") = a.TotalTime
                sumDistance += a.TotalDistance
                sumTime += a.TotalTime
                tmpDataTable.Rows.Add(drChild)
                '将开始位置和结束位置添加到列表
                AddrManager.Add(a.PreExtendInfo.MyRecLongtitude, a.PreExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.开始地址)
                AddrManager.Add(a.CurExtendInfo.MyRecLongtitude, a.CurExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.结束地址)
                index = index + 1
            Next
            AddrManager.Start()
            Dim drTotal As System.Data.DataRow = tmpDataTable.NewRow()
            drTotal.Item("总里程") = sumDistance.ToString("F2")
            drTotal.Item("总时间") = NetLibrary.ModuleDate.ConvertSecondToHourStr(sumTime)
            tmpDataTable.Rows.Add(drTotal)
            Me.DataGridViewTotal.DataSource = Nothing
            Me.DataGridViewTotal.DataSource = tmpDataTable
            BatchReportMap(extList, T)
            Me.LabelProgress.Text = String.Format("总数据量：" & tmpDataTable.Rows.Count)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitAccTmpDataTable")
        End Try
    End Sub

#End Region

    Private Sub ButtonOilSub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOilSub.Click
        ' Combines three oil lists into a new list, so the form's own lists are not changed, and
        ' sorts it by start time. Rows from all vehicles therefore appear in time order, and the
        ' address indexes follow that sorted order.
        Dim tmpList As New List(Of ClassExtendInfoReport)
        AddListToTmp(tmpList, Me.OilAddNormalList)
        AddListToTmp(tmpList, Me.OilSubUnNormalList)
        AddListToTmp(tmpList, Me.OilSubNormalList)
        ' List.Sort is not stable, so records with identical start times may come out in any
        ' relative order.
        tmpList.Sort(Function(a As ClassExtendInfoReport, b As ClassExtendInfoReport)
                         Return a.PreExtendInfo.SystemTime.CompareTo(b.PreExtendInfo.SystemTime)
                     End Function)
        InitOilTmpDataTable(tmpList, EnumReportSrc.耗油)
        Me.DisplayReportName(ButtonOilSub)
    End Sub

    ''' <summary>
    ''' Appends otherList to extList in its existing order; extList is changed in place.
    ''' </summary>
    Public Sub AddListToTmp(ByVal extList As List(Of ClassExtendInfoReport), ByVal otherList As List(Of ClassExtendInfoReport))
        For Each a As ClassExtendInfoReport In otherList
            extList.Add(a)
        Next
    End Sub

    Private Sub ButtonLowSpd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLowSpd.Click
        InitSpeedTmpDataTable(LowSpeedList, EnumReportSrc.怠速)
        DisplayReportName(Me.ButtonLowSpd)
    End Sub

    Private Sub ButtonOverspd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOverspd.Click
        InitSpeedTmpDataTable(OverSpeedList, EnumReportSrc.超速)
        DisplayReportName(Me.ButtonOverspd)
    End Sub

    Private Sub ButtonNormal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNormal.Click
        InitSpeedTmpDataTable(NormalRunList, EnumReportSrc.常速)
        DisplayReportName(Me.ButtonNormal)
    End Sub

    Private Sub ButtonRunSpd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRunSpd.Click
        ' The run report goes through the speed table builder, but its chart plots 总时间 rather than
        ' speed.
        InitSpeedTmpDataTable(RunList, EnumReportSrc.行车)
        DisplayReportName(Me.ButtonRunSpd)
    End Sub

    Private Sub ButtonStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStop.Click
        InitSpeedTmpDataTable(StopList, EnumReportSrc.停车)
        DisplayReportName(Me.ButtonStop)
    End Sub

    Private Sub ButtonAccOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAccOn.Click
        ' The ACC-on report uses the ACC table and draws durations.
        InitAccTmpDataTable(AccPowerOnList, EnumReportSrc.ACC开)
        DisplayReportName(Me.ButtonAccOn)
    End Sub

    Private Sub ButtonAccOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InitAccTmpDataTable(AccPowerOffList, EnumReportSrc.ACC关)
    End Sub

    ''' <summary>
    ''' This list and the other list properties below are read only when their report button is
    ''' clicked; each setter swaps the whole reference.
    ''' </summary>
    Private oilSubUnNormalListValue As New List(Of ClassExtendInfoReport)
    Public Property OilSubUnNormalList As List(Of ClassExtendInfoReport)
    Get
        Return oilSubUnNormalListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
        oilSubUnNormalListValue = value
    End Set
    End Property

    Private oilAddUnNormalListValue As New List(Of ClassExtendInfoReport)
    Public Property OilAddUnNormalList As List(Of ClassExtendInfoReport)
    Get
        Return oilAddUnNormalListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
        oilAddUnNormalListValue = value
    End Set
    End Property

    Private oilSubNormalListValue As New List(Of ClassExtendInfoReport)
    Public Property OilSubNormalList As List(Of ClassExtendInfoReport)
    Get
        Return oilSubNormalListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
        oilSubNormalListValue = value
    End Set
    End Property

    Private oilAddNormalListValue As New List(Of ClassExtendInfoReport)
    Public Property OilAddNormalList As List(Of ClassExtendInfoReport)
    Get
        Return oilAddNormalListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
        oilAddNormalListValue = value
    End Set
    End Property

    Private lowSpeedListValue As New List(Of ClassExtendInfoReport)
    Public Property LowSpeedList As List(Of ClassExtendInfoReport)
    Get
        Return lowSpeedListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
        lowSpeedListValue = value
    End Set
    End Property

    Private overSpeedListValue As New List(Of ClassExtendInfoReport)
    Public Property OverSpeedList As List(Of ClassExtendInfoReport)
    Get
        Return overSpeedListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
        overSpeedListValue = value
    End Set
    End Property

    Private normalRunListValue As New List(Of ClassExtendInfoReport)
    Public Property NormalRunList As List(Of ClassExtendInfoReport)
    Get
        Return normalRunListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
        normalRunListValue = value
    End Set
    End Property

    Private runListValue As New List(Of ClassExtendInfoReport)
    Public Property RunList As List(Of ClassExtendInfoReport)
    Get
        Return runListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
        runListValue = value
    End Set
    End Property

    Private stopListValue As New List(Of ClassExtendInfoReport)
    Public Property StopList As List(Of ClassExtendInfoReport)
    Get
        Return stopListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
        stopListValue = value
    End Set
    End Property

    Private accPowerOffListValue As New List(Of ClassExtendInfoReport)
    Public Property AccPowerOffList As List(Of ClassExtendInfoReport)
    Get
        Return accPowerOffListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
        accPowerOffListValue = value
    End Set
    End Property

    Private accPowerOnListValue As New List(Of ClassExtendInfoReport)
    Public Property AccPowerOnList As List(Of ClassExtendInfoReport)
    Get
        Return accPowerOnListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
        accPowerOnListValue = value
    End Set
    End Property

    ''' <summary>
    ''' Lists the plates that BatchReportMap draws, one start series and one end series per plate,
    ''' so plates should not repeat.
    ''' </summary>
    Private vnoListValue As New List(Of String)
    Public Property VnoList As List(Of String)
        Get
            Return vnoListValue
        End Get
        Set(ByVal value As List(Of String))
            vnoListValue = value
        End Set
    End Property
    ''' <summary>
    ''' Replaces a point's tooltip with text formatted by ReportSrc. PointIndex is negative when the
    ''' mouse is not over a data point, so nothing is changed then.
    ''' </summary>
    Private Sub ChartReportMap_GetToolTipText(ByVal sender As Object, ByVal e As System.Windows.Forms.DataVisualization.Charting.ToolTipEventArgs) Handles ChartReportMap.GetToolTipText
        Dim index As Integer = e.HitTestResult.PointIndex
        If index < 0 Then
            Return
        End If
        Try
            If e.HitTestResult.Series Is Nothing Then
                Return
            End If
            ' The point's axis label is converted to Date implicitly; a label that does not parse
            ' throws, and the error is only logged.
            Dim dt As Date = e.HitTestResult.Series.Points(index).AxisLabel
            Dim y As String = String.Empty
            Dim nValue As Double = e.HitTestResult.Series.Points(index).YValues(0)
            Select Case Me.ReportSrc
                Case EnumReportSrc.ACC开, EnumReportSrc.ACC关
                    ' Duration values are seconds; the Double is rounded to Integer with CInt
                    ' before conversion to an hour string.
                    y = String.Format("{0},时间{1},时长{2}", e.HitTestResult.Series.LegendText, dt, NetLibrary.ModuleDate.ConvertSecondToHourStr(CInt(nValue)))
                Case EnumReportSrc.超速, EnumReportSrc.怠速, EnumReportSrc.常速
                    ' Speeds are shown with two decimals; for example, 63.456 gives "63.46KM/H".
                    y = String.Format("{0},时间{1},速度{2}KM/H", e.HitTestResult.Series.LegendText, dt, nValue.ToString("f2"))
                Case EnumReportSrc.加油, EnumReportSrc.耗油
                    y = String.Format("{0},时间{1},油耗{2}升", e.HitTestResult.Series.LegendText, dt, nValue.ToString("f2"))
                Case EnumReportSrc.停车, EnumReportSrc.行车
                    y = String.Format("{0},时间{1},时长{2}", e.HitTestResult.Series.LegendText, dt, NetLibrary.ModuleDate.ConvertSecondToHourStr(CInt(nValue)))
            End Select
            ' When ReportSrc matches none of the cases, y stays empty and the tooltip text is set
            ' to an empty string.
            e.Text = y
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ChartReportMap_GetToolTipText")
        End Try
    End Sub

    ''' <summary>
    ''' Holds the enum's default value until BatchReportMap first completes.
    ''' </summary>
    Private reportSrcValue As EnumReportSrc
    Public Property ReportSrc As EnumReportSrc
        Get
            Return reportSrcValue
        End Get
        Set(ByVal value As EnumReportSrc)
            reportSrcValue = value
        End Set
    End Property

    Private Sub 保存到文件ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存到文件ToolStripMenuItem.Click
        Try
            With Me.SaveFileDialogOil
                .Filter = "xml file(*.xml)|*.xml"
                Dim result As DialogResult = .ShowDialog()
                If result = Windows.Forms.DialogResult.OK Then
                    Dim path As String = .FileName
                    ' Writes the chart's serialized state to the chosen XML file.
                    Me.ChartReportMap.Serializer.Save(path)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "保存到文件ToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub 保存到图形ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存到图形ToolStripMenuItem.Click
        Try
            With Me.SaveFileDialogOil
                .Filter = "xml file(*.jpeg)|*.jpeg"
                Dim result As DialogResult = .ShowDialog()
                If result = Windows.Forms.DialogResult.OK Then
                    Dim path As String = .FileName
                    ' Writes the chart as a JPEG image to the chosen path.
                    Me.ChartReportMap.SaveImage(path, Imaging.ImageFormat.Jpeg)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "保存图形ToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub 打印ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打印ToolStripMenuItem.Click
        Try
            With Me.ChartReportMap
                ' Passing True shows the print dialog before the chart is printed.
                .Printing.Print(True)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "打印ToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub ButtonLoadOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLoadOn.Click
        ' The load-on report is charted with the ACC关 kind, so its axis and tooltips show
        ' durations.
        InitLoadOnTmpDataTable(LoadOnList, EnumReportSrc.ACC关)
        DisplayReportName(Me.ButtonLoadOn)
    End Sub

    ''' <summary>
    ''' Builds the load-on report the same way as the ACC report, with its own column set. The
    ''' distance total here is accumulated as Single rather than Double before being formatted with
    ''' two decimals.
    ''' </summary>
    Public Sub InitLoadOnTmpDataTable(ByVal extList As List(Of ClassExtendInfoReport), ByVal T As EnumReportSrc)
        Try
            InitLoadOnDataTableClms()
            tmpDataTable.Clear()
            Dim index As Integer = 0
            Dim sumDistance As Single = 0.0
            Dim sumTime As Integer = 0
            For Each a As ClassExtendInfoReport In extList
                Dim drChild As System.Data.DataRow = tmpDataTable.NewRow()
                drChild.Item("车牌号") = a.PreExtendInfo.Vno
                drChild.Item("开始里程") = a.PreExtendInfo.CurrentDistanceStr
                drChild.Item("结束里程") = a.CurExtendInfo.CurrentDistanceStr
                drChild.Item("总里程") = a.TotalDistanceStr
                drChild.Item("开始时间") = a.PreExtendInfo.SystemTime
                drChild.Item("结束时间") = a.CurExtendInfo.SystemTime
                drChild.Item("总时间") = a.TotalTime
                tmpDataTable.Rows.Add(drChild)
                '将开始位置和结束位置添加到列表
                AddrManager.Add(a.PreExtendInfo.MyRecLongtitude, a.PreExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.开始地址)
                AddrManager.Add(a.CurExtendInfo.MyRecLongtitude, a.CurExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.结束地址)
                sumDistance += a.TotalDistance
                sumTime += a.TotalTime
                index = index + 1
            Next
            AddrManager.Start()
            Dim drTotal As System.Data.DataRow = tmpDataTable.NewRow()
            drTotal.Item("总里程") = sumDistance.ToString("F2")
            drTotal.Item("总时间") = NetLibrary.ModuleDate.ConvertSecondToHourStr(sumTime)
            tmpDataTable.Rows.Add(drTotal)
            Me.DataGridViewTotal.DataSource = Nothing
            Me.DataGridViewTotal.DataSource = tmpDataTable
            BatchReportMap(extList, T)
            Me.LabelProgress.Text = String.Format("总数据量：" & tmpDataTable.Rows.Count)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitAccTmpDataTable")
        End Try
    End Sub

    ''' <summary>
    ''' Same columns as InitAccTmpDataTableClms; errors are logged under the ACC method's name.
    ''' </summary>
    Public Sub InitLoadOnDataTableClms()
        Try
            With tmpDataTable
                .Columns.Clear()
                .Columns.Add("车牌号")
                .Columns.Add("开始里程")
                .Columns.Add("结束里程")
                .Columns.Add("总里程")
                .Columns.Add("开始时间")
                .Columns.Add("结束时间")
                .Columns.Add("总时间")
                .Columns.Add("开始位置")
                .Columns.Add("结束位置")
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitAccTmpDataTableClms")
        End Try
    End Sub

    Private Sub ButtonPowerOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPowerOff.Click
        ' The power-off button shows AccPowerOffList through the ACC builder and then sets the tab
        ' titles from this button's caption.
        InitAccTmpDataTable(AccPowerOffList, EnumReportSrc.ACC关)
        DisplayReportName(Me.ButtonPowerOff)
    End Sub

    Private Sub startAddrManager_GetAddrOver(ByVal sender As Object) Handles AddrManager.GetAddrOver
    End Sub


    ''' <summary>
    ''' The manager raises this when a coordinate needs an address; the request is passed on to the
    ''' UI thread with BeginInvoke, reusing the one-argument delegate type.
    ''' </summary>
    Private Sub startAddrManager_NeedSendAddr(ByVal sender As Object, ByVal tr As ClassTrackAddr) Handles AddrManager.NeedSendAddr
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateBatchExtendReportAddThread(AddressOf GetAddrInvoke), tr)
        Else
            GetAddrInvoke(tr)
        End If
    End Sub

    ''' <summary>
    ''' tr is typed Object, so lng and Lat are read by late binding. The request always carries the
    ''' start-address kind; which cell the reply fills is decided later from tr.IndexList.
    ''' </summary>
    Public Sub GetAddrInvoke(ByVal tr As Object)
        FrmGisClientNew.GetAreaNameForReport(tr.lng, tr.Lat, EnumReportSrcAddr.开始地址)
    End Sub


    ''' <summary>
    ''' Places an address in the grid. sender is the response holding the address text, and
    ''' tr.IndexList pairs a row index with a start or end address kind, so one reply can fill
    ''' several cells. Any error is ignored without logging, for example an index beyond the rows of
    ''' a report that has since replaced the earlier one.
    ''' </summary>
    Private Sub AddrManager_RecAddr(ByVal sender As Object, ByVal tr As ClassTrackAddr) Handles AddrManager.RecAddr
        Try
            Dim addrRsp As ClassAddrRsp = sender
            For Each kv As KeyValuePair(Of Integer, Integer) In tr.IndexList
                Select Case kv.Value
                    Case EnumReportSrcAddr.开始地址
                        Me.DataGridViewTotal.Rows(kv.Key).Cells("开始位置").Value = addrRsp.Addr
                    Case EnumReportSrcAddr.结束地址
                        Me.DataGridViewTotal.Rows(kv.Key).Cells("结束位置").Value = addrRsp.Addr
                End Select
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A single manager serves every report; the Init methods queue coordinates on it and call
    ''' Start, and its events reach this form through the Handles clauses above.
    ''' </summary>
    Private WithEvents AddrManager As New ClassTrackAddrManager
End Class
