' Builds the multi-vehicle report screen. A download button passes a time range and threshold
' strings to FrmPosition, and each category button turns one of the form's ClassExtendInfoReport
' lists into rows of one shared DataTable, adds a totals row, and draws a column chart with a
' start series and an end series for every vehicle in VnoList. The Init…TmpDataTable methods reset
' the table's columns, fill the rows, queue each row's start and end coordinates with AddrManager
' under that row's index, start it, rebind the grid, and call BatchReportMap. BatchReportMap gets
' the axis maximum from GetMaxValue and builds the series through CreateSingleReportMapChartArea.
' Addresses come back through the RecAddr event and are written into the grid row with the queued
' index, and ReportSrc, set after each chart is built, chooses the tooltip format.
Imports CommonDll
Imports CommonDll.AppException
Imports CommonDll.ClassMyLog
Imports CommonDll.ModuleCrypt
Imports CommonDll.ModuleStringByte
Imports NetLibrary.ModuleSystemDateTime
Imports NetLibrary.ModuleDate
Imports NetLibrary

Imports WindowsControlLibrary
Imports WindowsControlLibrary.ModulePublicFunction
Imports WindowsControlLibrary.ModuleExcel
Imports WindowsControlLibrary.ClassMyThreadPool

Imports System.Threading
Imports System.Threading.Timer

Imports System.IO
Imports System.Xml
Imports System.Windows.Forms.DataVisualization.Charting
Public Class FormMutiReport

#Region "Methods"
#Region "Initialize"

#Region "Attributies"

#End Region

#Region "Constructors"

#End Region

#End Region
#Region "Field Operation"

#End Region
#Region "FindOneByCondition Operation"

#End Region
#Region "FindAllByCondition Operation"

#End Region
#Region "Update Operation"

#End Region
#Region "Insert Operation"

#End Region
#Region "Business Method"
#End Region
#Region "UI Operation"
#Region "Param"
    ''' <summary>
    ''' Matches any Sub that takes one Object. It is used to marshal both the queued report
    ''' arguments and the ClassTrackAddr from address callbacks onto the UI thread.
    ''' </summary>
    Public Delegate Sub DelegateBatchExtendReportAddThread(ByVal p As Object)
    Private Delegate Sub DelegateBatchReportMapInvoke()

#End Region

#Region "General"

#End Region
#Region "Winform"

#End Region

#End Region
#End Region
#Region "Form Defined Methods"
    ''' <summary>
    ''' WithEvents is required so the Handles clauses below (GetAddrOver, NeedSendAddr, RecAddr)
    ''' attach to this instance. Every report method adds to this one shared manager; nothing here
    ''' clears it between reports.
    ''' </summary>
    Private WithEvents AddrManager As New ClassTrackAddrManager
    ''' <summary>
    ''' Stays False until ButtonDownLoad_Click runs. FormReport_FormClosing reads it, so closing the
    ''' form is only restricted after a download has begun.
    ''' </summary>
    Private _downloadStarted As Boolean = False
    Private Sub FormReport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Select Case e.CloseReason
                Case System.Windows.Forms.CloseReason.UserClosing
                    ' Once a download has been started, a user close is cancelled while the total grid
                    ' holds fewer rows than FrmPosition.GetCheckedCount. Other close reasons, such as
                    ' application shutdown, are never blocked here.
                    If _downloadStarted AndAlso Me.DataGridViewTotal.RowCount < FrmPosition.GetCheckedCount Then
                        e.Cancel = True
                    End If
            End Select
        Catch ex As System.Exception
            ' Any exception while deciding about the close is logged and swallowed, so the close
            ' then goes ahead unless e.Cancel was already set.
            WriteException(ex, TraceEventType.Critical, "FormReport_FormClosing")
        End Try
    End Sub

    Private Sub FormReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Clearing the grid's columns lets them be generated from whichever report table is
            ' bound first.
            Me.ButtonLoadOn.Text = My.Settings.appLoadOnHeader
            Me.DataGridViewTotal.Columns.Clear()
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "FormReport_Load")
        End Try
    End Sub

#Region "下载数据"

    Private Sub ButtonDownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDownLoad.Click
        Try
            ' This is set before anything else, so FormClosing starts guarding even if a later
            ' line in this handler throws.
            _downloadStarted = True
            ' All four report managers held by FrmMain are emptied before FrmPosition is
            ' configured, so data from an earlier download is not mixed into the new one.
            FrmMain.accReportManager.Clear()
            FrmMain.oilReportManager.Clear()
            FrmMain.SpeedReportManager.Clear()
            FrmMain.LoadOnReportManager.Clear()
            With FrmPosition
                .Text = "报表数据下载"
                .CmdType = EnumCommCmd.单车报表数据
                .StartTime = Me.UserControlDateTimePickerExtendReport.StartTime
                .EndTime = Me.UserControlDateTimePickerExtendReport.EndTime
                '油量,速度
                .para3 = publicModule.oilAddValue & "," & publicModule.oilSubValue
                ' Each threshold pair is joined with a comma, in the same add-then-sub or
                ' over-then-low order as para3. For example, overSpeedValue 80 and lowSpeedValue 5
                ' produce "80,5".
                .para4 = publicModule.overSpeedValue & "," & publicModule.lowSpeedValue
                ' FrmMain is passed as owner only when FrmPosition is hidden. A form that is
                ' already visible is simply shown again without changing its owner.
                If (.Visible = False) Then
                    .Show(FrmMain)
                Else
                    .Show()
                End If

            End With
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "ButtonDownLoad_Click")
        End Try

    End Sub
    ''' <summary>
    ''' Packs the three arguments into a 3-element Object array, because QueueUserWorkItem accepts a
    ''' single state object, and returns at once. The pool thread then routes the array to the UI
    ''' thread.
    ''' </summary>
    Public Sub BatchExtendReportAdd(ByVal vno As String, ByVal vl As List(Of ClassVehicleInfo), ByVal drBasicList As List(Of ClassDayReportBasic))
        Dim p(2) As Object
        p(0) = vno
        p(1) = vl
        p(2) = drBasicList
        ' The work item runs on a pool thread, so BatchExtendReportAddInovke must not touch
        ' controls directly.
        ThreadPool.QueueUserWorkItem(AddressOf BatchExtendReportAddInovke, p)
    End Sub
    Public Sub BatchExtendReportAddInovke(ByVal p As Object)
        If Me.InvokeRequired Then
            ' The array p is wrapped in a new one-element Object array. Without the wrapper,
            ' BeginInvoke would treat p's three elements as three separate arguments, which does
            ' not match the one-parameter delegate.
            Me.BeginInvoke(New DelegateBatchExtendReportAddThread(AddressOf BatchExtendReportAddThread), New Object() {p})
        Else
            BatchExtendReportAddThread(p)
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. The packed vehicle arguments in p are not read; the only effect is
    ''' re-enabling the download button.
    ''' </summary>
    Public Sub BatchExtendReportAddThread(ByVal p As Object)
        Try

            Me.ButtonDownLoad.Enabled = True

        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "BatchExtendReportAdd")
        End Try
    End Sub
#End Region

    Private Sub DataGridViewTotal_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles DataGridViewTotal.DataBindingComplete
        ' Runs after every DataSource change, so the headers are redone for each report's column
        ' set.
        DisplayDatagridViewHeader(DataGridViewTotal)

    End Sub

    Private Sub DataGridViewTotal_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewTotal.RowsAdded
        Try
            ' Called once per batch of added rows with the first new index, so the totals row gets
            ' its row header as well.
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewTotal, e.RowIndex, "DataGridViewTotal_RowsAdded")
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "DataGridViewTotal_RowsAdded")
        End Try
    End Sub
    Private Sub ToolStripMenuItemSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSave.Click
        ' Text.Length is used as a Boolean here. Any nonzero length passes, and 0 shows the
        ' message. DisplayReportName sets this text, so after a report button it reads like
        ' "超速报表".
        If Me.ClassMyTabPageReportTable.Text.Length Then
            ExportDataGridViewToExcel(Me.DataGridViewTotal, Me.ClassMyTabPageReportTable.Text, "")
        Else
            MsgBox("必须选择一项", MsgBoxStyle.Critical)
        End If

    End Sub
    Private Sub 导出TXTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出TXTToolStripMenuItem.Click
        If Me.ClassMyTabPageReportTable.Text.Length Then
            ' The tab text is used as the export name, and the path returned by the export is then
            ' opened for viewing with ShowReportTxt.
            Dim fileName As String = ExportDataGridViewToTxtFile(Me.DataGridViewTotal, Me.ClassMyTabPageReportTable.Text)
            ShowReportTxt(fileName, Me.ClassMyTabPageReportTable.Text)
        Else
            MsgBox("必须选择一项", MsgBoxStyle.Critical)
        End If
    End Sub
#Region "Oil"
    ''' <summary>
    ''' One table is reused by every report type. Each Init…Clms call replaces its columns, and the
    ''' grid stays bound to this same instance. Columns.Add(name) creates String columns, so times
    ''' and numbers are stored as text.
    ''' </summary>
    Private tmpDataTable As New DataTable

#Region "加油"

    Private Sub ButtonOilAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOilAdd.Click
        ' The 加油 report shows only OilAddUnNormalList. The 耗油 report builds its own merged list
        ' instead.
        Me.InitOilTmpDataTable(OilAddUnNormalList, EnumReportSrc.加油)
        Me.DisplayReportName(Me.ButtonOilAdd)
    End Sub
    ''' <summary>
    ''' Both tab captions come from the button's text. For example, a button reading "停车" gives
    ''' "停车报表" and "停车图". The export menu items rely on the table caption.
    ''' </summary>
    Public Sub DisplayReportName(ByVal btn As YNButton)
        Me.ClassMyTabPageReportTable.Text = btn.Text & "报表"
        Me.ClassMyTabPageReportMap.Text = btn.Text & "图"
    End Sub
    Public Sub InitOilTmpDataTableClms()
        Try
            With Me.tmpDataTable
                ' Columns are cleared first because the previous report may have left a different
                ' schema on the shared table.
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
                .Columns.Add("开始位置")
                .Columns.Add("结束位置")
            End With
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "InitOilTmpDataTableClms")
        End Try
    End Sub
    ''' <summary>
    ''' Removes a finished address response from the manager. The ers argument is not read.
    ''' </summary>
    Public Sub SetAddr(ByVal ers As EnumReportSrcAddr, ByVal addrRsp As ClassAddrRsp)
        Try
            Me.AddrManager.Remove(addrRsp)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "SetAddr")
        End Try
    End Sub
    Public Sub InitOilTmpDataTable(ByVal extList As List(Of ClassExtendInfoReport), ByVal t As EnumReportSrc)
        Try
            InitOilTmpDataTableClms()
            ' Clear drops any rows left from the previous report. InitOilTmpDataTableClms has
            ' already replaced the columns.
            Me.tmpDataTable.Clear()
            Dim totalOil As Double = 0
            Dim totalDistance As Double = 0
            ' Totals are summed across rows. totalTime is an Integer of the same unit
            ' ConvertSecondToHourStr expects.
            Dim totalTime As Integer = 0
            ' index is the position of the row about to be added. Because rows go in with no
            ' sorting in between, it equals the grid row index that AddrManager_RecAddr writes
            ' back to.
            Dim index As Integer = 0
            For Each ext In extList
                Dim dr = tmpDataTable.NewRow
                With dr
                    .Item("车牌号") = ext.PreExtendInfo.Vno
                    .Item("开始油量") = ext.PreExtendInfo.CurrentOilStr
                    .Item("结束油量") = ext.CurExtendInfo.CurrentOilStr
                    .Item("总耗油") = ext.TotalOilStr
                    .Item("开始里程") = ext.PreExtendInfo.CurrentDistanceStr
                    .Item("结束里程") = ext.CurExtendInfo.CurrentDistanceStr
                    .Item("总里程") = ext.TotalDistanceStr
                    ' The start time has a fixed format, while the end time below uses the default
                    ' DateTime.ToString of the current culture. Both are stored as strings in the
                    ' String columns.
                    .Item("开始时间") = ext.PreExtendInfo.SystemTime.ToString("yyyy-MM-dd HH:mm:ss")
                    .Item("结束时间") = ext.CurExtendInfo.SystemTime.ToString
                    .Item("总时间") = ext.TotalTime
                End With
                tmpDataTable.Rows.Add(dr)

                totalOil = totalOil + ext.TotalOil
                totalDistance = totalDistance + ext.TotalDistance
                totalTime = totalTime + ext.TotalTime

                ' Each row queues two lookups under the same index, one tagged 报表开始 and one tagged
                ' 报表结束. For example, the third record queues index 2 twice, and the replies fill
                ' 开始位置 and 结束位置 of grid row 2.
                Me.AddrManager.Add(ext.PreExtendInfo.MyRecLongtitude, ext.PreExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.报表开始)
                Me.AddrManager.Add(ext.CurExtendInfo.MyRecLongtitude, ext.CurExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.报表结束)
                index += 1
            Next
            ' Start is called only after every row is queued, so the manager has the whole batch
            ' before lookups begin.
            Me.AddrManager.Start()

            ' The chart is built before the totals row is added. Even if it were built later, the
            ' totals row has no 车牌号, so the per-vehicle filters in BatchReportMap would never
            ' select it.
            Me.BatchReportMap(extList, t)

            Dim tdr = Me.tmpDataTable.NewRow
            With tdr
                ' F2 rounds to two decimals; for example 12.345 becomes "12.35". The totals row
                ' leaves the other columns DBNull, so it shows blanks apart from the three total
                ' columns.
                .Item("总耗油") = totalOil.ToString("F2")
                .Item("总里程") = totalDistance.ToString("F2")
                .Item("总时间") = ConvertSecondToHourStr(totalTime)
            End With
            tmpDataTable.Rows.Add(tdr)
            ' Setting DataSource to Nothing first is needed because assigning the same table
            ' object again is not a change. Without it the grid would keep the previous report's
            ' columns.
            Me.DataGridViewTotal.DataSource = Nothing
            Me.DataGridViewTotal.DataSource = Me.tmpDataTable
            ' The count includes the totals row, so 5 records display as 总数据量：6. No placeholders
            ' are used, so String.Format only returns the concatenated text.
            Me.LabelProgress.Text = String.Format("总数据量：" & Me.tmpDataTable.Rows.Count)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "InitOilTmpDataTable")
        End Try
    End Sub
    ''' <summary>
    ''' Matches on CurExtendInfo.Vno, the end record of each pair. The result is an empty list when
    ''' nothing matches, and Nothing only when an exception was logged.
    ''' </summary>
    Public Function GetExtListByVno(ByVal vno As String, ByVal extList As List(Of ClassExtendInfoReport)) As List(Of ClassExtendInfoReport)
        Try
            Dim retList As New List(Of ClassExtendInfoReport)
            For Each ext In extList
                If ext.CurExtendInfo.Vno = vno Then
                    retList.Add(ext)
                End If
            Next
            Return retList
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetExtListByVno")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the whole chart for one report. It clears every series, gets the value range over all
    ''' records, then adds one start and one end series per entry in VnoList to the single chart
    ''' area "ChartAreaMain".
    ''' </summary>
    Public Sub BatchReportMap(ByVal extList As List(Of ClassExtendInfoReport), ByVal t As EnumReportSrc)
        Try
            With Me.ChartReportMap
                ' Series names are vno & "start" and vno & "end". Adding a name that already
                ' exists throws, so old series must be removed first. A vehicle listed twice in
                ' VnoList would throw on its second Add; the exception is logged and the remaining
                ' vehicles get no series.
                .Series.Clear()                    '清除后才更新数据
            End With
            Dim M1 As Double
            Dim M2 As Double
            ' Each report type is mapped to the one value GetMaxValue switches on. 加油 and 耗油 map
            ' to oil, the ACC types and 停车/行车 to time, and the speed types to speed. Any other
            ' value leaves M1 and M2 at 0.
            Select Case t
                Case EnumReportSrc.加油, EnumReportSrc.耗油
                    GetMaxValue(extList, EnumReportSrc.加油, M1, M2)
                Case EnumReportSrc.ACC开, EnumReportSrc.ACC关
                    GetMaxValue(extList, EnumReportSrc.ACC开, M1, M2)
                Case EnumReportSrc.超速, EnumReportSrc.怠速, EnumReportSrc.常速
                    GetMaxValue(extList, EnumReportSrc.常速, M1, M2)
                Case EnumReportSrc.停车, EnumReportSrc.行车
                    GetMaxValue(extList, EnumReportSrc.行车, M1, M2)
            End Select
            '类报表时，ext应该仅属于一个车辆


            For Each vno In Me.VnoList
                ' This is never Nothing unless GetExtListByVno hit an exception, so a vehicle with
                ' no records still gets empty series.
                Dim vnoExtList = GetExtListByVno(vno, extList)
                If vnoExtList IsNot Nothing Then
                    '创建数据源
                    Dim dt = Me.tmpDataTable.Copy
                    dt.Rows.Clear()
                    ' A single quote in the plate is doubled to fit the filter syntax. For
                    ' example, A'1 becomes 车牌号='A''1'. The totals row has a null 车牌号 and is never
                    ' matched.
                    For Each dr In Me.tmpDataTable.Select("车牌号='" & Replace(vno, "'", "''") & "'")
                        dt.ImportRow(dr)
                    Next
                    Me.CreateSingleReportMapChartArea(t, vnoExtList, "ChartAreaMain", vno, dt, M1, M2)
                End If
            Next
            ' Set only after the series exist. ChartReportMap_GetToolTipText reads it to pick its
            ' text format, so it always describes the chart currently drawn.
            Me.ReportSrc = t
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "BatchReportMap")
        End Try
    End Sub
    ''' <summary>
    ''' Adds the start and end series for one vehicle and reapplies the shared chart-area settings.
    ''' Because every vehicle uses the same area, the last call's settings stay in force. Those
    ''' settings do not vary between vehicles, since max comes from the whole list, and min is not
    ''' read here.
    ''' </summary>
    Public Sub CreateSingleReportMapChartArea(ByVal t As EnumReportSrc, ByVal extList As List(Of ClassExtendInfoReport), ByVal chartName As String, ByVal vno As String, ByVal dr As DataTable, ByVal max As Double, ByVal min As Double)
        Try
            Dim startSeriesName As String = vno & "start"
            Dim endSeriesName As String = vno & "end"
            With Me.ChartReportMap
                Dim startSeries = .Series.Add(startSeriesName)
                With startSeries
                    ' The chart area named by chartName must already exist on the chart. The
                    ' series are only attached to it, never created.
                    .ChartArea = chartName
                    .Legend = "Legend1"
                    .LegendText = vno & "开始值"
                End With

                Dim endSeries = .Series.Add(endSeriesName)
                With endSeries
                    .ChartArea = chartName
                    .Legend = "Legend1"
                    .LegendText = vno & "结束值"
                End With

                With .ChartAreas(chartName)
                    '设置X轴网络线
                    With .AxisX.MajorGrid
                        .LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                        .LineColor = Color.LightGray
                    End With
                    '设置Y轴网络线
                    With .AxisY.MajorGrid
                        .LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                        .LineColor = Color.LightGray
                    End With
                    '设置Y轴辅助网络线
                    With .AxisY2.MajorGrid
                        .LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                        .LineColor = Color.DarkGray
                    End With
                    ''鼠标选择属性
                    .CursorX.AutoScroll = True
                    .CursorX.IsUserEnabled = True
                    .CursorX.IsUserSelectionEnabled = True
                    .CursorX.AxisType = DataVisualization.Charting.AxisType.Primary
                    .CursorX.IntervalType = DataVisualization.Charting.DateTimeIntervalType.Auto

                    ''鼠标选择属性
                    .CursorY.AutoScroll = True
                    .CursorY.IsUserEnabled = True
                    .CursorY.IsUserSelectionEnabled = True
                    .CursorY.AxisType = DataVisualization.Charting.AxisType.Primary
                    .CursorY.IntervalType = DataVisualization.Charting.DateTimeIntervalType.Auto

                    .AxisX.ScaleView.Zoomable = True
                    .AxisX.ScrollBar.IsPositionedInside = True
                    .AxisX.ScrollBar.ButtonStyle = DataVisualization.Charting.ScrollBarButtonStyles.All
                    .AxisX.ScrollBar.ButtonColor = Color.Gray
                    .AxisY.ScaleView.Zoomable = True
                    .AxisY.ScrollBar.IsPositionedInside = True
                    .AxisY.ScrollBar.ButtonStyle = DataVisualization.Charting.ScrollBarButtonStyles.All
                    .AxisY.ScrollBar.ButtonColor = Color.Gray


                    ':横坐标的间隔设置为自动
                    .AxisX.IntervalAutoMode = DataVisualization.Charting.IntervalAutoMode.VariableCount
                    ':横坐标的间隔单位设置为天
                    .AxisX.Interval = 2
                    .AxisX.IntervalOffset = 0
                    .AxisX.IntervalType = DataVisualization.Charting.DateTimeIntervalType.Days
                    .AxisX.IntervalOffsetType = DataVisualization.Charting.DateTimeIntervalType.Auto
                    .AxisX.Title = "时间"
                    .AxisX.ToolTip = "开始时间"
                End With
            End With
            With Me.ChartReportMap.Series(startSeriesName)
                .XAxisType = DataVisualization.Charting.AxisType.Primary
                .YAxisType = DataVisualization.Charting.AxisType.Primary
                .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                ' Both series are columns on the primary axes. The start series puts each value at
                ' the record's start time and the end series puts it at the end time, so one
                ' record gives two columns.
                .ChartType = DataVisualization.Charting.SeriesChartType.Column
                Select Case t
                    Case EnumReportSrc.ACC开, EnumReportSrc.ACC关
                        .YValueType = DataVisualization.Charting.ChartValueType.Int32
                        ' dr.Select() with no filter returns every row of this vehicle's table,
                        ' and each row becomes one point from the named X and Y columns. The
                        ' values are strings parsed by the chart under the declared value types.
                        .Points.DataBind(dr.Select, "开始时间", "总时间", "")
                        ' #VALX, #VAL and #INDEX are chart keywords replaced per point.
                        ' ChartReportMap_GetToolTipText overwrites this text whenever the mouse is
                        ' over a point.
                        .ToolTip = String.Format("时间{0},时间{1},{2}", "#VALX", "#VAL", "#INDEX")
                    Case EnumReportSrc.超速, EnumReportSrc.怠速, EnumReportSrc.常速
                        .YValueType = DataVisualization.Charting.ChartValueType.Int32
                        .Points.DataBind(dr.Select, "开始时间", "开始速度", "")
                        .ToolTip = String.Format("时间{0},速度{1},{2}", "#VALX", "#VAL", "#INDEX")
                    Case EnumReportSrc.加油, EnumReportSrc.耗油
                        .YValueType = DataVisualization.Charting.ChartValueType.Single
                        ' For oil reports both series plot 总耗油. For example, a record from 08:00
                        ' to 09:30 with 总耗油 "12.50" gives a 12.5 column at 08:00 in the start
                        ' series and another at 09:30 in the end series.
                        .Points.DataBind(dr.Select, "开始时间", "总耗油", "")
                        .ToolTip = String.Format("时间{0},油耗{1}升,{2}", "#VALX", "#VAL", "#INDEX")
                    Case EnumReportSrc.停车, EnumReportSrc.行车
                        .YValueType = DataVisualization.Charting.ChartValueType.Int32
                        .Points.DataBind(dr.Select, "开始时间", "总时间", "")
                        .ToolTip = String.Format("时间{0},时长{1},{2}", "#VALX", "#VAL", "#INDEX")
                End Select
                .XValueMember = "开始时间"
            End With

            With Me.ChartReportMap.Series(endSeriesName)
                .XAxisType = DataVisualization.Charting.AxisType.Primary
                .YAxisType = DataVisualization.Charting.AxisType.Primary
                .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                .ChartType = DataVisualization.Charting.SeriesChartType.Column
                Select Case t
                    Case EnumReportSrc.ACC开, EnumReportSrc.ACC关
                        .YValueType = DataVisualization.Charting.ChartValueType.Int32
                        .Points.DataBind(dr.Select, "结束时间", "总时间", "")
                        .ToolTip = String.Format("时间{0},时长{1},{2}", "#VALX", "#VAL", "#INDEX")
                    Case EnumReportSrc.超速, EnumReportSrc.怠速, EnumReportSrc.常速
                        .YValueType = DataVisualization.Charting.ChartValueType.Int32
                        ' Speed reports plot the end record's speed at the end time, matching 开始速度
                        ' at the start time in the start series. These columns exist only in the
                        ' table from InitSpeedTmpDataTableClms.
                        .Points.DataBind(dr.Select, "结束时间", "结束速度", "")
                        .ToolTip = String.Format("时间{0},速度{1},{2}", "#VALX", "#VAL", "#INDEX")
                    Case EnumReportSrc.加油, EnumReportSrc.耗油
                        .YValueType = DataVisualization.Charting.ChartValueType.Single
                        .Points.DataBind(dr.Select, "结束时间", "总耗油", "")
                        .ToolTip = String.Format("时间{0},油耗{1}升,{2}", "#VALX", "#VAL", "#INDEX")
                    Case EnumReportSrc.停车, EnumReportSrc.行车
                        .YValueType = DataVisualization.Charting.ChartValueType.Int32
                        .Points.DataBind(dr.Select, "结束时间", "总时间", "")
                        .ToolTip = String.Format("时间{0},时长{1},{2}", "#VALX", "#VAL", "#INDEX")
                End Select
                .XValueMember = "结束时间"
            End With

            With Me.ChartReportMap.ChartAreas(chartName)
                Select Case t
                    ' The Y-axis title follows the same grouping of report types as the data
                    ' binding above.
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

                .AxisY.Minimum = 0
                ' The maximum is raised by 1 and rounded through a string that is converted back
                ' to a number. For example, max 4.6 gives "6" and max 4.0 gives "5". With max 0
                ' the axis runs from 0 to 1.
                .AxisY.Maximum = (max + 1).ToString("f0")
                .AxisY2.Minimum = 0

                ' The secondary Y axis gets the same range as the primary one, so its grid lines
                ' line up with the primary scale.
                .AxisY2.Maximum = (max + 1).ToString("f0")
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CreateSingleReportMapChartArea")
        End Try
    End Sub
    ''' <summary>
    ''' Scans the list once for the largest and smallest of the field the report type selects:
    ''' TotalOil, TotalSpeed or TotalTime. Results are returned through the ByRef arguments. For an
    ''' empty list, or a type outside these cases, both come back 0.
    ''' </summary>
    Public Sub GetMaxValue(ByVal extList As List(Of ClassExtendInfoReport), ByVal reportSrc As EnumReportSrc, ByRef maxValue As Double, ByRef minValue As Double)
        Try
            ' max starts at 0, so it never goes below 0. For example, values 3.5, 1.2 and 4.0 give
            ' max 4.0 and min 1.2, while values that are all negative give max 0.
            Dim max As Double = 0
            Dim min As Double = 0
            For i = 0 To extList.Count - 1
                Select Case reportSrc
                    Case EnumReportSrc.加油, EnumReportSrc.耗油
                        If extList(i).TotalOil > max Then
                            max = extList(i).TotalOil
                        End If
                        ' min is seeded from the first element rather than from 0, so it holds the
                        ' true smallest value even when every value is positive.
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
            ' The outputs are assigned only after the loop finishes. If the loop throws, the
            ' caller keeps whatever values it passed in.
            maxValue = max
            minValue = min
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetMaxValue")
        End Try
    End Sub
#End Region
#Region "速度"
    Public Sub InitSpeedTmpDataTableClms()
        Try
            With Me.tmpDataTable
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
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "InitSpeedTmpDataTableClms")
        End Try
    End Sub
    ''' <summary>
    ''' This variant adds 开始速度 and 结束速度 from MyRecSpeed. It is shared by the speed reports and the
    ''' 行车/停车 reports, which all chart from this table layout.
    ''' </summary>
    Public Sub InitSpeedTmpDataTable(ByVal extList As List(Of ClassExtendInfoReport), ByVal t As EnumReportSrc)
        Try
            InitSpeedTmpDataTableClms()
            Me.tmpDataTable.Clear()
            Dim index As Integer = 0
            Dim totalDistance As Double = 0
            Dim totalTime As Integer = 0
            For Each ext In extList
                Dim dr = tmpDataTable.NewRow
                With dr
                    .Item("车牌号") = ext.PreExtendInfo.Vno
                    .Item("开始里程") = ext.PreExtendInfo.CurrentDistanceStr
                    .Item("结束里程") = ext.CurExtendInfo.CurrentDistanceStr
                    .Item("总里程") = ext.TotalDistanceStr
                    ' The SystemTime values are stored through the String columns, so they take
                    ' DateTime's default string form here.
                    .Item("开始时间") = ext.PreExtendInfo.SystemTime
                    .Item("结束时间") = ext.CurExtendInfo.SystemTime
                    .Item("总时间") = ext.TotalTime
                    .Item("开始速度") = ext.PreExtendInfo.MyRecSpeed
                    .Item("结束速度") = ext.CurExtendInfo.MyRecSpeed
                End With
                totalDistance = totalDistance + ext.TotalDistance
                totalTime = totalTime + ext.TotalTime
                tmpDataTable.Rows.Add(dr)
                Me.AddrManager.Add(ext.PreExtendInfo.MyRecLongtitude, ext.PreExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.报表开始)
                Me.AddrManager.Add(ext.CurExtendInfo.MyRecLongtitude, ext.CurExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.报表结束)
                index += 1
            Next
            Me.AddrManager.Start()
            ' Here the grid is rebound before the totals row is added. The row still appears
            ' because the grid is bound to this same table and picks up added rows.
            Me.DataGridViewTotal.DataSource = Nothing
            Me.DataGridViewTotal.DataSource = Me.tmpDataTable
            Dim tdr = Me.tmpDataTable.NewRow
            With tdr
                .Item("总里程") = totalDistance.ToString("F2")
                .Item("总时间") = ConvertSecondToHourStr(totalTime)
            End With
            tmpDataTable.Rows.Add(tdr)
            ' Only the speed types and 停车/行车 draw a chart. For any other t the previous chart and
            ' ReportSrc stay as they were.
            Select Case t
                Case EnumReportSrc.超速, EnumReportSrc.常速, EnumReportSrc.怠速
                    Me.BatchReportMap(extList, t)
                Case EnumReportSrc.停车, EnumReportSrc.行车
                    Me.BatchReportMap(extList, t)
            End Select
            Me.LabelProgress.Text = String.Format("总数据量：" & Me.tmpDataTable.Rows.Count)
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "InitSpeedTmpDataTable")
        End Try
    End Sub
#End Region
#Region "Acc"
    Public Sub InitAccTmpDataTableClms()
        Try
            With Me.tmpDataTable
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
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "InitAccTmpDataTableClms")
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the oil report, but without the oil columns. The chart is drawn after the
    ''' totals row and after binding, and T goes unchanged to BatchReportMap to choose the
    ''' time-based plotting.
    ''' </summary>
    Public Sub InitAccTmpDataTable(ByVal extList As List(Of ClassExtendInfoReport), ByVal T As EnumReportSrc)
        Try
            InitAccTmpDataTableClms()
            Me.tmpDataTable.Clear()
            Dim index As Integer = 0
            Dim totalDistance As Double = 0
            Dim totalTime As Integer = 0
            For Each ext In extList
                Dim dr = tmpDataTable.NewRow
                With dr
                    .Item("车牌号") = ext.PreExtendInfo.Vno
                    .Item("开始里程") = ext.PreExtendInfo.CurrentDistanceStr
                    .Item("结束里程") = ext.CurExtendInfo.CurrentDistanceStr
                    .Item("总里程") = ext.TotalDistanceStr
                    .Item("开始时间") = ext.PreExtendInfo.SystemTime
                    .Item("结束时间") = ext.CurExtendInfo.SystemTime
                    .Item("总时间") = ext.TotalTime
                End With
                totalDistance = totalDistance + ext.TotalDistance
                totalTime = totalTime + ext.TotalTime
                tmpDataTable.Rows.Add(dr)
                Me.AddrManager.Add(ext.PreExtendInfo.MyRecLongtitude, ext.PreExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.报表开始)
                Me.AddrManager.Add(ext.CurExtendInfo.MyRecLongtitude, ext.CurExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.报表结束)


                index += 1
            Next
            Me.AddrManager.Start()
            Dim tdr = Me.tmpDataTable.NewRow
            With tdr
                .Item("总里程") = totalDistance.ToString("F2")
                .Item("总时间") = ConvertSecondToHourStr(totalTime)
            End With
            tmpDataTable.Rows.Add(tdr)
            Me.DataGridViewTotal.DataSource = Nothing
            Me.DataGridViewTotal.DataSource = Me.tmpDataTable
            Me.BatchReportMap(extList, T)
            Me.LabelProgress.Text = String.Format("总数据量：" & Me.tmpDataTable.Rows.Count)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "InitAccTmpDataTable")
        End Try
    End Sub
#End Region
#Region "耗油"
    Private Sub ButtonOilSub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOilSub.Click
        ' A fresh list is used so merging does not change the form's source lists. It combines
        ' OilAddNormalList, OilSubUnNormalList and OilSubNormalList, but not OilAddUnNormalList.
        Dim tmp As New List(Of ClassExtendInfoReport)
        AddListToTmp(tmp, Me.OilAddNormalList)
        AddListToTmp(tmp, Me.OilSubUnNormalList)
        AddListToTmp(tmp, Me.OilSubNormalList)
        ' The merged list is sorted by start time ascending, so rows from the three sources
        ' interleave in time order. List.Sort is not stable, so records with equal start times may
        ' come out in any order.
        tmp.Sort(Function(a As ClassExtendInfoReport, b As ClassExtendInfoReport) a.PreExtendInfo.SystemTime.CompareTo(b.PreExtendInfo.SystemTime))
        InitOilTmpDataTable(tmp, EnumReportSrc.耗油)
        Me.DisplayReportName(Me.ButtonOilSub)
    End Sub
    ''' <summary>
    ''' Appends the references of otherList onto extList in their existing order. The records
    ''' themselves are not copied.
    ''' </summary>
    Public Sub AddListToTmp(ByVal extList As List(Of ClassExtendInfoReport), ByVal otherList As List(Of ClassExtendInfoReport))
        For Each ext In otherList
            extList.Add(ext)
        Next
    End Sub
#End Region
#Region "速度"
    Private Sub ButtonLowSpd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLowSpd.Click
        Me.InitSpeedTmpDataTable(Me.LowSpeedList, EnumReportSrc.怠速)
        Me.DisplayReportName(Me.ButtonLowSpd)
    End Sub

    Private Sub ButtonOverspd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOverspd.Click
        Me.InitSpeedTmpDataTable(Me.OverSpeedList, EnumReportSrc.超速)
        Me.DisplayReportName(Me.ButtonOverspd)
    End Sub

    Private Sub ButtonNormal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNormal.Click
        Me.InitSpeedTmpDataTable(Me.NormalRunList, EnumReportSrc.常速)
        Me.DisplayReportName(Me.ButtonNormal)
    End Sub
#End Region
#Region "状态"
    Private Sub ButtonRunSpd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRunSpd.Click
        Me.InitSpeedTmpDataTable(Me.RunList, EnumReportSrc.行车)
        Me.DisplayReportName(Me.ButtonRunSpd)
    End Sub

    Private Sub ButtonStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStop.Click
        Me.InitSpeedTmpDataTable(Me.StopList, EnumReportSrc.停车)
        Me.DisplayReportName(Me.ButtonStop)
    End Sub
#End Region
#Region "Acc"
    Private Sub ButtonAccOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAccOn.Click
        Me.InitAccTmpDataTable(Me.AccPowerOnList, EnumReportSrc.ACC开)
        Me.DisplayReportName(Me.ButtonAccOn)
    End Sub
    Private Sub ButtonAccOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.InitAccTmpDataTable(Me.AccPowerOffList, EnumReportSrc.ACC关)
    End Sub

#End Region
#End Region
#Region "Param"
    ''' <summary>
    ''' Each list starts empty, not Nothing. A report button reads one or more of them when clicked,
    ''' so their contents must be set before a report is chosen.
    ''' </summary>
    Public Property OilSubUnNormalList As New List(Of ClassExtendInfoReport)
    Public Property OilAddUnNormalList As New List(Of ClassExtendInfoReport)
    Public Property OilSubNormalList As New List(Of ClassExtendInfoReport)
    Public Property OilAddNormalList As New List(Of ClassExtendInfoReport)
    Public Property LowSpeedList As New List(Of ClassExtendInfoReport)
    Public Property OverSpeedList As New List(Of ClassExtendInfoReport)
    Public Property NormalRunList As New List(Of ClassExtendInfoReport)
    Public Property RunList As New List(Of ClassExtendInfoReport)
    Public Property StopList As New List(Of ClassExtendInfoReport)
    Public Property AccPowerOffList As New List(Of ClassExtendInfoReport)
    Public Property AccPowerOnList As New List(Of ClassExtendInfoReport)
    Public Property LoadOnList As New List(Of ClassExtendInfoReport)
    Public Property LoadOnOrphantList As New List(Of ClassExtendInfoReport)
    ''' <summary>
    ''' Decides which vehicles get chart series. A vehicle whose records are in a list but whose
    ''' plate is missing here still gets table rows, but nothing is drawn for it.
    ''' </summary>
    Public Property VnoList As New List(Of String)
    Private Sub ChartReportMap_GetToolTipText(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataVisualization.Charting.ToolTipEventArgs) Handles ChartReportMap.GetToolTipText
        ' PointIndex is -1 when the mouse is over something other than a data point, and then the
        ' default tooltip is kept.
        Dim pointindex As Integer = e.HitTestResult.PointIndex
        ' 把取值类型转为DateTime
        If pointindex < 0 Then
            Return
        End If
        Try
            If (e.HitTestResult.Series Is Nothing) Then
                Return
            End If

            ' The point's AxisLabel text must convert to a DateTime. If it does not, the exception
            ' is logged and e.Text keeps the series tooltip.
            Dim itemxdate As DateTime = CType(e.HitTestResult.Series.Points(pointindex).AxisLabel, DateTime)
            Dim tips As String = String.Empty
            Dim itemydata As Double = e.HitTestResult.Series.Points(pointindex).YValues(0)
            Select Case ReportSrc
                Case EnumReportSrc.ACC开, EnumReportSrc.ACC关
                    ' For time-based reports the Y value is rounded to a Long and formatted by
                    ' ConvertSecondToHourStr. The other reports show it with two decimals plus a
                    ' unit.
                    tips = String.Format("{0},时间{1},时长{2}", e.HitTestResult.Series.LegendText, itemxdate, ConvertSecondToHourStr(CLng(itemydata)))
                Case EnumReportSrc.超速, EnumReportSrc.怠速, EnumReportSrc.常速
                    tips = String.Format("{0},时间{1},速度{2}KM/H", e.HitTestResult.Series.LegendText, itemxdate, itemydata.ToString("f2"))
                Case EnumReportSrc.加油, EnumReportSrc.耗油
                    tips = String.Format("{0},时间{1},油耗{2}升", e.HitTestResult.Series.LegendText, itemxdate, itemydata.ToString("f2"))
                Case EnumReportSrc.停车, EnumReportSrc.行车
                    tips = String.Format("{0},时间{1},时长{2}", e.HitTestResult.Series.LegendText, itemxdate, ConvertSecondToHourStr(CLng(itemydata)))
            End Select
            ' Setting e.Text replaces the keyword-based tooltip set on the series. A ReportSrc
            ' outside the listed cases leaves tips empty.
            e.Text = tips

        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "ChartReportMap_GetToolTipText")
        End Try
    End Sub

    Public Property ReportSrc As EnumReportSrc

#End Region
#Region "InitReportMap"
    Private Sub 保存到文件ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存到文件ToolStripMenuItem.Click
        Try
            With Me.SaveFileDialogOil
                .Filter = "xml file(*.xml)|*.xml"
                Dim DialogResult As DialogResult
                DialogResult = .ShowDialog() '弹出对话框  
                If DialogResult = DialogResult.OK Then
                    Dim str As String = .FileName '点击了确定，则  
                    ' Serializer.Save writes the chart's serialized XML definition to the chosen
                    ' path. Cancelling the dialog writes nothing.
                    ChartReportMap.Serializer.Save(str)
                End If
            End With

        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "保存到文件ToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub 保存到图形ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存到图形ToolStripMenuItem.Click
        Try
            With Me.SaveFileDialogOil
                .Filter = "xml file(*.jpeg)|*.jpeg"
                Dim DialogResult As DialogResult
                DialogResult = .ShowDialog() '弹出对话框  
                If DialogResult = DialogResult.OK Then
                    Dim str As String = .FileName '点击了确定，则  
                    ' Saves the chart as it is currently rendered, as a JPEG, to the path chosen
                    ' in the same dialog component the XML save uses.
                    ChartReportMap.SaveImage(str, System.Drawing.Imaging.ImageFormat.Jpeg)
                End If
            End With
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "保存图形ToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub 打印ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打印ToolStripMenuItem.Click
        Try
            With ChartReportMap
                ' Passing True shows the print dialog before printing.
                .Printing.Print(True)
            End With

        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "打印ToolStripMenuItem_Click")
        End Try
    End Sub
#End Region
#Region "LoadOn"
    Private Sub ButtonLoadOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLoadOn.Click
        ' The load-on report uses LoadOnList but is charted as ACC关, so its chart plots 总时间 with
        ' time-based axis limits.
        Me.InitLoadOnTmpDataTable(Me.LoadOnList, EnumReportSrc.ACC关)
        Me.DisplayReportName(Me.ButtonLoadOn)
    End Sub
    Public Sub InitLoadOnTmpDataTable(ByVal extList As List(Of ClassExtendInfoReport), ByVal T As EnumReportSrc)
        Try
            InitLoadOnDataTableClms()
            Me.tmpDataTable.Clear()
            Dim index As Integer = 0
            ' This report sums distance as Single, while the others use Double. The total is still
            ' shown with two decimals.
            Dim totalDistance As Single = 0
            Dim totalTime As Integer = 0
            For Each ext In extList
                Dim dr = tmpDataTable.NewRow
                With dr
                    .Item("车牌号") = ext.PreExtendInfo.Vno
                    .Item("开始里程") = ext.PreExtendInfo.CurrentDistanceStr
                    .Item("结束里程") = ext.CurExtendInfo.CurrentDistanceStr
                    .Item("总里程") = ext.TotalDistanceStr
                    .Item("开始时间") = ext.PreExtendInfo.SystemTime
                    .Item("结束时间") = ext.CurExtendInfo.SystemTime
                    .Item("总时间") = ext.TotalTime

                End With
                tmpDataTable.Rows.Add(dr)
                Me.AddrManager.Add(ext.PreExtendInfo.MyRecLongtitude, ext.PreExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.报表开始)
                Me.AddrManager.Add(ext.CurExtendInfo.MyRecLongtitude, ext.CurExtendInfo.MyRecLatitude, index, EnumReportSrcAddr.报表结束)
                totalDistance = totalDistance + ext.TotalDistance
                totalTime = totalTime + ext.TotalTime
                index += 1
            Next

            Me.AddrManager.Start()
            Dim tdr = Me.tmpDataTable.NewRow
            With tdr
                .Item("总里程") = totalDistance.ToString("F2")
                .Item("总时间") = ConvertSecondToHourStr(totalTime)
            End With
            tmpDataTable.Rows.Add(tdr)
            Me.DataGridViewTotal.DataSource = Nothing
            Me.DataGridViewTotal.DataSource = Me.tmpDataTable

            Me.BatchReportMap(extList, T)
            Me.LabelProgress.Text = String.Format("总数据量：" & Me.tmpDataTable.Rows.Count)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "InitAccTmpDataTable")
        End Try
    End Sub
    Public Sub InitLoadOnDataTableClms()
        Try
            With Me.tmpDataTable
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
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "InitAccTmpDataTableClms")
        End Try
    End Sub
#End Region
#Region "PowerOff"

    Private Sub ButtonPowerOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPowerOff.Click
        ' Shows the same list and report type as ButtonAccOff_Click, but also updates the tab
        ' captions from this button.
        Me.InitAccTmpDataTable(Me.AccPowerOffList, EnumReportSrc.ACC关)
        Me.DisplayReportName(Me.ButtonPowerOff)
    End Sub
#End Region
#Region "AddrManager"
    Private Sub startAddrManager_GetAddrOver(ByVal sender As Object) Handles AddrManager.GetAddrOver

    End Sub

    Private Sub startAddrManager_NeedSendAddr(ByVal sender As Object, ByVal tr As ClassTrackAddr) Handles AddrManager.NeedSendAddr
        If Me.InvokeRequired Then
            ' tr is wrapped in a one-element array so BeginInvoke passes it as the single argument
            ' of the one-Object delegate.
            Me.BeginInvoke(New DelegateBatchExtendReportAddThread(AddressOf GetAddrInvoke), New Object() {tr})
        Else
            GetAddrInvoke(tr)
        End If

    End Sub
    Public Sub GetAddrInvoke(ByVal tr As Object)

    End Sub
    ''' <summary>
    ''' sender is the address response and tr.IndexList holds the row-index and start/end tag pairs
    ''' queued by the report methods. Each pair writes the address into 开始位置 or 结束位置 of that grid
    ''' row. The totals row is never queued, so it never receives an address.
    ''' </summary>
    Private Sub AddrManager_RecAddr(ByVal sender As Object, ByVal tr As ClassTrackAddr) Handles AddrManager.RecAddr
        Try
            ' The assignment relies on implicit conversion. A sender of another type throws, and
            ' this handler's catch drops the exception without logging it.
            Dim ar As ClassAddrRsp = sender
            For Each item In tr.IndexList
                Select Case item.Value
                    Case EnumReportSrcAddr.报表开始
                        ' Rows are addressed by the index queued when the report was built. If a
                        ' different report is bound before the reply arrives, the address lands in
                        ' that report's row with the same index, or throws and is dropped if that
                        ' row does not exist.
                        Me.DataGridViewTotal.Rows(item.Key).Cells("开始位置").Value = ar.Addr
                    Case EnumReportSrcAddr.报表结束
                        Me.DataGridViewTotal.Rows(item.Key).Cells("结束位置").Value = ar.Addr
                End Select
            Next
        Catch ex As System.Exception

        End Try

    End Sub
#End Region

#End Region
End Class
