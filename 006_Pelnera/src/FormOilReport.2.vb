' Builds a fuel report for one vehicle over a time range chosen with the date picker.
' ButtonDownloadOil_Click only configures and shows FrmPosition with the range, and the grids stay
' empty until a list of position messages is assigned to SetExtendInfo. That setter starts
' BAckgroundWorkerOil, whose DoWork fills fullListDataTable and runs
' oilReportManager.BatchOilReport to split the data into four refuel and consumption lists.
' Completion is passed through the thread pool and back to the UI thread with BeginInvoke. There
' BatchOilRunComplete draws the chart, binds the raw grid and calls BatchOilReport to fill the
' summary grids. The detail popup, tooltips and track playback later read fullListDataTable,
' tmpList and ptslist, so those must stay in step with the last run.
Imports CommonDll
Imports WindowsControlLibrary
Imports WindowsControlLibrary.ModulePublicFunction
Imports WindowsControlLibrary.MyControls.ModuleControlFunctions
Imports Pelnera.publicModule


Public Class FormOilReport

    ''' <summary>
    ''' Plate number shown in the title and labels; it holds a placeholder until SetVno is called.
    ''' </summary>
    Private vno As String = "无"

    '地图上的点，保存所有的点，用于回放
    Private ptslist As New List(Of GMap.NET.PointLatLng)

    ''' <summary>
    ''' Declared WithEvents so the totalReport handler at the end can bind. Its four result lists
    ''' are filled on the worker thread in DoWork and read on the UI thread in BatchOilReport and
    ''' AddRowsToOilReport.
    ''' </summary>
    Private WithEvents oilReportManager As New ClassOilReportManager

    ''' <summary>
    ''' Raw per-message rows for the current run. The worker writes them, and then the chart series,
    ''' oilDgv, the track copy and the tooltip all read them. The tooltip relies on chart point i
    ''' being row i of this table.
    ''' </summary>
    Private fullListDataTable As New DataTable

    Private mouseLocation As New Point

    ''' <summary>
    ''' Every report event from the four manager lists, merged and sorted by time. Entry i matches
    ''' row i of oilReportDgv, which oilReportDgv_CellClick relies on to find a row's detail data.
    ''' </summary>
    Private tmpList As New List(Of ClassExtendInfoReport)

    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    ''' <summary>
    ''' Enables downloading only when the user has the oil report right. It then lays out the raw
    ''' grid and the five report grids and gives fullListDataTable its columns before any worker can
    ''' write to it.
    ''' </summary>
    Private Sub FormOilReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ButtonDownloadOil.Enabled = UserInfo.OilReport

            ' oilDgv gets no columns of its own here because it is bound directly to
            ' fullListDataTable later.
            With oilDgv
                .Dock = DockStyle.Fill
                .ContextMenuStrip = ContextMenuStripSaveDgv
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False
                Dim alternatingCellStyle As New DataGridViewCellStyle()
                alternatingCellStyle.BackColor = Color.AliceBlue
                .AlternatingRowsDefaultCellStyle = alternatingCellStyle
            End With

            ' The main report grid and the four category grids share the same 13-column layout, so
            ' the row-filling methods can address cells by the same column names.
            InitDgvForOilReport(oilReportDgv)

            InitDgvForOilReport(YDataGridViewAbnormalOilAdd)
            InitDgvForOilReport(YDataGridViewAbnormalOilSub)
            InitDgvForOilReport(YDataGridViewOilAdd)
            InitDgvForOilReport(YDataGridViewOilSub)

            Me.LabelDisplayDetails.Text = GetDisplayDetails("无")

            InitDataTable(fullListDataTable)


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FormOilReport_Load")
        End Try


    End Sub

    ''' <summary>
    ''' The column names created here ("oilType", "startTime", "totalDis", "oilPercent", "isSteal",
    ''' "extend" and the rest) are the keys that AddRowsToOilReport, AddRowsToOilReports,
    ''' SetRowColor, AddRowsToTotalReportRowDgv and oilReportDgv_CellClick use to find cells.
    ''' Renaming one means changing all of those methods.
    ''' </summary>
    Public Sub InitDgvForOilReport(dgv As DataGridView)
        Try
            With dgv
                .Dock = DockStyle.Fill
                .ContextMenuStrip = ContextMenuStripSaveDgv
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False

                ' Only rows are cleared and columns are then added, so the grid's existing columns
                ' are not reset.
                .Rows.Clear()

                Dim col As DataGridViewColumn

                col = CreateDataGridColumn(80, "oilType", "行驶状态")
                .Columns.Add(col)
                col = CreateDataGridColumn(220, "startTime", "开始时间")
                .Columns.Add(col)
                col = CreateDataGridColumn(220, "endTime", "结束时间")
                .Columns.Add(col)

                col = CreateDataGridColumn(180, "totalTime", "时间差")
                .Columns.Add(col)
                col = CreateDataGridColumn(140, "startOil", "开始油量")
                .Columns.Add(col)
                col = CreateDataGridColumn(140, "endOil", "结束油量")
                .Columns.Add(col)
                col = CreateDataGridColumn(60, "totalOil", "油量差")
                .Columns.Add(col)

                col = CreateDataGridColumn(80, "startDis", "开始里程")
                .Columns.Add(col)

                col = CreateDataGridColumn(80, "endDis", "结束里程")
                .Columns.Add(col)

                col = CreateDataGridColumn(160, "totalDis", "里程差")
                .Columns.Add(col)
                col = CreateDataGridColumn(160, "oilPercent", "百公里油耗")
                .Columns.Add(col)
                col = CreateDataGridColumn(80, "isSteal", "油量状态")
                .Columns.Add(col)


                ' A command-style column whose "+" cells open the detail popup through
                ' oilReportDgv_CellClick, which matches on the name "extend".
                col = CreateDataGridColumnCmd(60, "extend", "展开")
                .Columns.Add(col)
                Dim alternatingCellStyle As New DataGridViewCellStyle()
                alternatingCellStyle.BackColor = Color.AliceBlue
                .AlternatingRowsDefaultCellStyle = alternatingCellStyle
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InitDgvForOilReport")
        End Try

    End Sub


    ''' <summary>
    ''' Stores the plate for later titles and refreshes the label at once with the picker's current
    ''' range text.
    ''' </summary>
    Public Sub SetVno(ByVal vehicleNo As String)
        vno = vehicleNo
        Me.LabelDisplayDetails.Text = GetDisplayDetails(vehicleNo)

    End Sub


    Private vinfoValue As New ClassVehicleInfo
    ''' <summary>
    ''' Vehicle data used elsewhere in this form: fullCostOil sets the refuel and consumption
    ''' thresholds and the chart's Y maximum, and VehicleNO sets the track window title.
    ''' </summary>
    Public Property VInfo() As ClassVehicleInfo
        Get
            Return vinfoValue
        End Get
        Set(ByVal value As ClassVehicleInfo)
            vinfoValue = value

        End Set
    End Property

    '根据指定的开始时间和结束时间，下载指定的扩展信息
    Private Sub ButtonDownloadOil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDownloadOil.Click
        ' Clears every report grid first, so rows from a previous run cannot mix with the next
        ' one. AddRowsToOilReport depends on oilReportDgv starting empty because it colours rows
        ' by list index.
        Try
            '先清理掉原来的表格里面的数据
            Me.oilReportDgv.Rows.Clear()

            Me.YDataGridViewAbnormalOilAdd.Rows.Clear()
            Me.YDataGridViewAbnormalOilSub.Rows.Clear()

            Me.YDataGridViewOilAdd.Rows.Clear()
            Me.YDataGridViewOilSub.Rows.Clear()

            Dim time1 As Date = UserControlDateTimePickerOilReport.StartTime

            Dim time2 As Date = UserControlDateTimePickerOilReport.EndTime

            Const cmdType As EnumCommCmd = EnumCommCmd.cmdGetExtendInfo
            ' The comparison is strict, so a range whose start equals its end is rejected along
            ' with a reversed one.
            If time1 < time2 Then
                ' FrmPosition receives the command type and the range. The report itself is built
                ' only when a message list is later assigned to SetExtendInfo.
                With FrmPosition
                    .CmdType = cmdType
                    .StartTime = time1
                    .EndTime = time2
                    ' Show with an owner is only valid for a form that is not yet visible. An
                    ' already visible form is just shown again without an owner.
                    If Not (.Visible) Then
                        .Show(FrmMain)
                    Else
                        .Show()
                    End If
                End With

                ' The window title and the label both get the plate plus the picker's summary of
                ' the range.
                Me.Text = GetDisplayDetails(vno)
                Me.LabelDisplayDetails.Text = Me.Text
            Else
                MsgBox("开始时间与结束时间选择有问题！", MsgBoxStyle.Critical, publicModule.appDisplayTitle)

            End If


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonDownloadOil_Click")
        End Try

    End Sub


    ''' <summary>
    ''' Writes the chart's full definition, including series and settings, to an XML file through
    ''' the chart serializer.
    ''' </summary>
    Private Sub 保存到文件ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存到文件ToolStripMenuItem.Click
        Try
            With SaveFileDialogOil
                .Filter = "xml file(*.xml)|*.xml"
                Dim result As DialogResult = .ShowDialog()
                If result = Windows.Forms.DialogResult.OK Then
                    Dim s As String = .FileName
                    Me.ChartReport.Serializer.Save(s)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "保存到文件ToolStripMenuItem_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the chart as a JPEG image. RestoreDirectory is set after the dialog has closed, so it
    ''' only applies the next time this dialog is used.
    ''' </summary>
    Private Sub 保存图形ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存图形ToolStripMenuItem.Click
        Try
            With SaveFileDialogOil
                .Filter = "xml file(*.jpeg)|*.jpeg"
                Dim result As DialogResult = .ShowDialog()
                If result = DialogResult.OK Then
                    Dim s As String = .FileName
                    Me.ChartReport.SaveImage(s, Imaging.ImageFormat.Jpeg)
                End If
                .RestoreDirectory = True
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "保存图形ToolStripMenuItem_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Passing True makes the chart show the print dialog before printing.
    ''' </summary>
    Private Sub 打印ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打印ToolStripMenuItem.Click
        Try
            With ChartReport
                .Printing.Print(True)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "打印ToolStripMenuItem_Click")
        End Try
    End Sub


    Private setExtendInfoValue As New List(Of ClassSendMsg)
    ''' <summary>
    ''' Assigning a list here is what actually starts a report run. The list is stored even when it
    ''' is then rejected.
    ''' </summary>
    Public Property SetExtendInfo() As List(Of ClassSendMsg)
        Get
            Return setExtendInfoValue
        End Get
        Set(ByVal value As List(Of ClassSendMsg))
            setExtendInfoValue = value
            Try
                '先判断是不是空
                With value
                    ' An empty list only shows a "no data" message, so the previous report stays
                    ' on screen.
                    If .Count = 0 Then
                        MsgBox(My.Resources.strNoDataFound, MsgBoxStyle.Information, My.Resources.strAppTitle)
                        Exit Property
                    End If
                End With

                With BAckgroundWorkerOil
                    ' A second assignment while the worker is still running is dropped silently;
                    ' only the first run's data reaches the grids.
                    If .IsBusy Then Exit Property

                    ProgressBarDownload.Value = 0

                    ' Unbinding both grids before the worker writes to fullListDataTable keeps the
                    ' bound grid from reacting to table changes made off the UI thread. oilDgv is
                    ' bound again in BatchOilRunComplete.
                    Me.oilDgv.DataSource = Nothing
                    Me.oilReportDgv.DataSource = Nothing

                    Dim isGoogleMapFlag As Boolean = False
                    ' The map-type flag is read here on the UI thread because it looks at a map
                    ' control. It then travels to the worker as the second element of args.
                    isGoogleMapFlag = IsGoogleMap(_frmGisClientNew.GMapMain)
                    Dim args(1) As Object '用户传入参数

                    args(0) = value
                    args(1) = isGoogleMapFlag

                    .RunWorkerAsync(args)
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "setExtendInfoValue")
            End Try
        End Set
    End Property

    '在多线程中处理数据,只能返回一个相应的结果，不要改变任何公共的值
    Private Sub BAckgroundWorkerOil_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BAckgroundWorkerOil.DoWork
        ' Runs on a pool thread, so it works only on the list and flag passed in e.Argument and on
        ' fields that no control is bound to while it runs.
        Try
            Dim extendInfo As List(Of ClassSendMsg) = e.Argument(0)
            '获取传递的参数
            Dim gFlag As NetLibrary.Mapx.EnumIsGoogleMap = e.Argument(1)
            ' With no data the worker ends without a Result, and the completion path then receives
            ' Nothing.
            If extendInfo.Count = 0 Then Exit Sub

            '里面包括了所有的地图上的坐标点，用于回放
            Dim ptslist As New List(Of GMap.NET.PointLatLng)

            ' The first message's distance divided by 1000 seeds the start of the run.
            ' BatchOilRunComplete reads f(0) and f(1) as the low and high end of the distance axis
            ' in km.
            Dim defaultLen As Single = extendInfo(0).Distance / 1000
            Dim defaultOil As Single = 0


            ' Fills fullListDataTable and the local point list, and reports progress through the
            ' worker passed in.
            AddRowsToDataTable(extendInfo, defaultLen, defaultOil, gFlag, ptslist, fullListDataTable, BAckgroundWorkerOil)

            ' The add and subtract thresholds are percentages of a full tank. For example, a
            ' fullCostOil of 200 and an oaPara of 5 give addPara = 200 * 5 / 100 = 10.
            oaPara = oilAddValue
            osPara = oilSubValue

            Dim addPara As Double = Convert.ToDouble(VInfo.fullCostOil) * oaPara / 100
            Dim subPara As Double = Convert.ToDouble(VInfo.fullCostOil) * osPara / 100

            ' Classifies the messages into the manager's four normal and abnormal add and subtract
            ' lists, using the two thresholds and the filter count setting.
            oilReportManager.BatchOilReport(extendInfo, addPara, subPara, My.Settings.appFilterCount)

            ' Swaps in the new coordinate list as a whole; ButtonTrAckPlay_Click passes it to the
            ' track window's worker.
            Me.ptslist = ptslist

            ' The two-element array is the only thing the worker hands back; index 0 is the start
            ' distance and index 1 is the end value.
            Dim f(1) As Single
            f(0) = defaultLen
            f(1) = defaultOil
            e.Result = f
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BAckgroundWorkerOil_DoWork")
        End Try

    End Sub

    Private oaPara As Double
    Private osPara As Double

    '查找前一个点的K值
    Public Function GetKValue(ByVal p1 As ClassSendMsg, ByVal p2 As ClassSendMsg) As Single

        ' Returns how fast the fuel level changes between two messages, as the absolute fuel
        ' difference per FILETIME tick (100 ns). For example, 50 to 48 over 10 s is 2 /
        ' 100,000,000 = 0.00000002.
        Try
            ' Equal timestamps would divide by zero, so -1 is returned as a marker that no rate
            ' exists. If an exception is caught, the function falls through and returns 0.
            If Not (p1.SystemTime = p2.SystemTime) Then
                Dim t1 As Long = p1.SystemTime.ToFileTimeUtc()
                Dim t2 As Long = p2.SystemTime.ToFileTimeUtc()

                Return (Math.Abs((p2.Oil - p1.Oil) / (t2 - t1)))
            Else
                Return -1
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetKValue")
        End Try

    End Function

    Private Sub BAckgroundWorkerOil_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BAckgroundWorkerOil.ProgressChanged
        ' Raised on the UI thread, so the progress bar can be set directly.
        ProgressBarDownload.Value = e.ProgressPercentage
    End Sub

    Private Sub BAckgroundWorkerOil_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BAckgroundWorkerOil.RunWorkerCompleted

        ' The result goes to a pool thread first and is posted back with BeginInvoke, so the chart
        ' and grids are built after this completed event has returned rather than inside it.
        Threading.ThreadPool.QueueUserWorkItem(AddressOf BatchOilRunCompleteInvoke, e.Result)

    End Sub

    '最后采取显示统计图表
    Public Sub BatchOilRunCompleteInvoke(ByVal o As Object)
        ' When called from the pool thread, InvokeRequired is true and the work is queued onto the
        ' UI thread. A direct call from the UI thread runs synchronously.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateInvokeObject(AddressOf BatchOilRunComplete), o)
        Else
            BatchOilRunComplete(o)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the chart from nothing on every run, then binds the raw grid, then fills the report
    ''' grids. It must run on the UI thread because it touches controls throughout.
    ''' </summary>
    Public Sub BatchOilRunComplete(ByVal o As Object)

        Try
            ' A Nothing result, from an empty or failed worker run, makes f(1) throw. That is
            ' caught below, so the chart and grids keep their previous contents.
            Dim f() As Single = o
            '一共有多少公里
            Dim dlen As Integer = f(1) - f(0)
            With ChartReport
                ' Areas, series and legends are all cleared, so the series names added below are
                ' unique again on each rebuild.
                .ChartAreas.Clear()
                .Series.Clear()
                .Legends.Clear()

                .Legends.Add("LegendOil")
                Dim c_a As DataVisualization.Charting.ChartArea = .ChartAreas.Add("ChartAreaOil")
                '油耗
                Dim s1 As DataVisualization.Charting.Series = .Series.Add("SeriesOil") '"油耗总量"
                With s1
                    .ChartArea = c_a.Name
                    .Legend = "LegendOil"
                    .LegendText = "油耗"
                    .Color = Color.Red
                End With
                Dim s2 As DataVisualization.Charting.Series = .Series.Add("SeriesSpeed") '"速度"
                With s2
                    .ChartArea = c_a.Name
                    .Legend = "LegendOil"
                    .LegendText = "速度"
                    .Color = Color.Green
                End With
                Dim s3 As DataVisualization.Charting.Series = .Series.Add("SeriesDistance") '"里程"
                With s3
                    .ChartArea = c_a.Name
                    .Legend = "LegendOil"
                    .LegendText = "里程"
                    .Color = Color.Blue
                End With
                Dim s4 As DataVisualization.Charting.Series = .Series.Add("SeriesPowerOn") '"点火状态"
                With s4
                    .ChartArea = c_a.Name
                    .Legend = "LegendOil"
                    .LegendText = "点火"
                    .Color = Color.Gold
                End With
                ' The temperature series exists only when the setting is on. The binding below and
                ' the tooltip check the same setting before using "SeriesTemp".
                Dim s5 As DataVisualization.Charting.Series
                If My.Settings.appShowTempReport Then
                    s5 = .Series.Add("SeriesTemp") '"温度"
                    With s5
                        .ChartArea = c_a.Name
                        .Legend = "LegendOil"
                        .LegendText = "温度"
                        .Color = Color.Purple
                    End With
                End If

                Dim s6 As DataVisualization.Charting.Series = .Series.Add("SeriesWeight") '"重量"
                With s6
                    .ChartArea = c_a.Name
                    .Legend = "LegendOil"
                    .LegendText = "重量"
                    .Color = Color.Black
                End With
                Dim s7 As DataVisualization.Charting.Series = .Series.Add("SeriesPresure") '"压力"
                With s7
                    .ChartArea = c_a.Name
                    .Legend = "LegendOil"
                    .LegendText = "气压"
                    .Color = Color.Olive
                End With
                With c_a
                    ' The cursor lines are hidden, but selection stays enabled so the user can
                    ' drag to zoom on either axis.
                    .CursorX.LineColor = Color.Transparent
                    .CursorY.LineColor = Color.Transparent
                    With .AxisX.MajorGrid
                        .LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                        .LineColor = Color.LightGray
                    End With
                    With .AxisY.MajorGrid
                        .LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                        .LineColor = Color.LightGray
                    End With
                    With .AxisY2.MajorGrid
                        .LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                        .LineColor = Color.DarkGray
                    End With
                    .CursorX.AutoScroll = True
                    .CursorX.IsUserEnabled = True
                    .CursorX.IsUserSelectionEnabled = True
                    .CursorX.AxisType = DataVisualization.Charting.AxisType.Primary
                    .CursorX.IntervalType = DataVisualization.Charting.DateTimeIntervalType.Hours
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

                    ' One-hour X intervals match the hour-based cursor, and the labels show date
                    ' and minute.
                    .AxisX.IntervalAutoMode = DataVisualization.Charting.IntervalAutoMode.VariableCount
                    .AxisX.Interval = 1
                    .AxisX.IntervalOffset = 0
                    .AxisX.IntervalType = DataVisualization.Charting.DateTimeIntervalType.Hours
                    .AxisX.IntervalOffsetType = DataVisualization.Charting.DateTimeIntervalType.NotSet
                    .AxisX.LabelStyle.Format = "yyyy-MM-dd HH:mm"
                    .AxisX.Title = "时间"
                    .AxisX.ToolTip = "时间"
                    .AxisY.Title = "油耗/速度/温度/重量/压力"
                    .AxisY.ToolTip = "油耗"
                    .AxisY.Minimum = 0
                    ' The shared Y axis runs from 0 to the tank size, but never to less than 150.
                    ' A 200 L tank gives 200 and a 120 L tank gives 150.
                    If VInfo.fullCostOil > 150 Then
                        .AxisY.Maximum = VInfo.fullCostOil
                    Else
                        .AxisY.Maximum = 150
                    End If
                End With
                With .Series("SeriesOil")
                    .XAxisType = DataVisualization.Charting.AxisType.Primary
                    .YAxisType = DataVisualization.Charting.AxisType.Primary
                    .YValueType = DataVisualization.Charting.ChartValueType.Double
                    .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                    .ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                    ' Binds every row of fullListDataTable with currentTime as X. Because every
                    ' series binds the same rows in the same order, point index i means table row
                    ' i in each series.
                    .Points.DataBind(fullListDataTable.Select(), "currentTime", "ColumnOil", "")
                    .XValueMember = "currentTime"
                End With
                With .Series("SeriesSpeed")
                    .XAxisType = DataVisualization.Charting.AxisType.Primary
                    .YAxisType = DataVisualization.Charting.AxisType.Primary
                    .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                    .YValueType = DataVisualization.Charting.ChartValueType.Int32
                    .ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                    .Points.DataBind(fullListDataTable.Select(), "currentTime", "speed", "")
                    .XValueMember = "currentTime"
                End With
                If My.Settings.appShowTempReport Then
                    With .Series("SeriesTemp")
                        .XAxisType = DataVisualization.Charting.AxisType.Primary
                        .YAxisType = DataVisualization.Charting.AxisType.Primary
                        .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                        .YValueType = DataVisualization.Charting.ChartValueType.Int32
                        .ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                        .Points.DataBind(fullListDataTable.Select(), "currentTime", "ColumnTemp", "")
                        .XValueMember = "currentTime"
                    End With
                End If

                With .Series("SeriesDistance")
                    .XAxisType = DataVisualization.Charting.AxisType.Primary
                    ' Distance is the only series on the secondary axis, so large km values do not
                    ' squash the fuel and speed lines.
                    .YAxisType = DataVisualization.Charting.AxisType.Secondary
                    .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                    .YValueType = DataVisualization.Charting.ChartValueType.Int32
                    .ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                    .Points.DataBind(fullListDataTable.Select(), "currentTime", "ColumnDistance", "")
                    .XValueMember = "currentTime"
                End With
                With .Series("SeriesPowerOn")
                    .XAxisType = DataVisualization.Charting.AxisType.Primary
                    .YAxisType = DataVisualization.Charting.AxisType.Primary
                    .YValueType = DataVisualization.Charting.ChartValueType.Int32
                    .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                    .ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                    ' The ignition series plots colIsValide. The tooltip treats the value "1" as
                    ' ignition on.
                    .Points.DataBind(fullListDataTable.Select(), "currentTime", "colIsValide", "")
                    .XValueMember = "currentTime"
                End With

                With .Series("SeriesWeight")
                    .XAxisType = DataVisualization.Charting.AxisType.Primary
                    .YAxisType = DataVisualization.Charting.AxisType.Primary
                    .YValueType = DataVisualization.Charting.ChartValueType.Double
                    .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                    .ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                    .Points.DataBind(fullListDataTable.Select(), "currentTime", "columnWeight", "")
                    .XValueMember = "currentTime"
                End With
                With .Series("SeriesPresure")
                    .XAxisType = DataVisualization.Charting.AxisType.Primary
                    .YAxisType = DataVisualization.Charting.AxisType.Primary
                    .YValueType = DataVisualization.Charting.ChartValueType.Double
                    .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                    .ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                    .Points.DataBind(fullListDataTable.Select(), "currentTime", "Columnpresure", "")
                    .XValueMember = "currentTime"
                End With

                With c_a.AxisY2
                    .Title = "里程"
                    .ToolTip = "里程"
                    ' CLng rounds, "\ 1" leaves the whole number unchanged, and 1 km of margin
                    ' goes on each side. For example, f(0) = 1234.6 gives a minimum of 1234 and
                    ' f(1) = 1290.2 gives a maximum of 1291.
                    .Minimum = CLng(f(0)) \ 1 - 1
                    .Maximum = CLng(f(1)) \ 1 + 1
                End With

            End With

            '处理原始数据表格
            Me.oilDgv.DataSource = Me.fullListDataTable

            SetDgvForOil(Me.oilDgv)

            '进行温度，油位，里程数据的合并和平滑处理
            BatchOilReport(dlen)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BAckgroundWorkerOil_RunWorkerCompleted")
        End Try

    End Sub

    '批量添加油耗数据，进行油位合并和平滑处理
    '这个函数必须是在UI线程或者在Invoke中调用
    Public Sub BatchOilReport(ByVal length As Integer)

        Try

            Dim totalDistance As Double = 0
            Dim totalOil As Double = 0
            Dim totalTime As Double = 0


            ' Rebuilt on each run so that its indices match the rows about to be added to
            ' oilReportDgv.
            Me.tmpList.Clear()


            ' The four lists are appended in this order: abnormal add, abnormal subtract, normal
            ' add, normal subtract. The sort below puts them into time order.
            For i = 0 To Me.oilReportManager.oilAddUnNormalList.Count - 1
                Me.tmpList.Add(Me.oilReportManager.oilAddUnNormalList(i))
            Next

            For i = 0 To Me.oilReportManager.oilSubUnNormalList.Count - 1
                Me.tmpList.Add(Me.oilReportManager.oilSubUnNormalList(i))
            Next

            For i = 0 To Me.oilReportManager.oilAddNormalList.Count - 1
                Me.tmpList.Add(Me.oilReportManager.oilAddNormalList(i))
            Next

            For i = 0 To Me.oilReportManager.oilSubNormalList.Count - 1
                Me.tmpList.Add(Me.oilReportManager.oilSubNormalList(i))
            Next

            '按照时间排序
            BubbleSortExtendInfoReport(Me.tmpList)

            AddRowsToOilReport(Me.tmpList, totalOil, totalDistance, totalTime)

            ' Reset here because this is the last step of a run.
            Me.ProgressBarDownload.Value = 0


            Me.LabelDisplayDetails.Text = GetDisplayDetails(vno) & "，总里程(KM)：" & length
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchOilReport")
        End Try

    End Sub


    '增加行到油耗表，需要缩放成1.0公里的数据进行显示
    Public Sub AddRowsToOilReports(dgv As DataGridView, oilList As List(Of ClassExtendInfoReport))
        ' Fills one of the four category grids. Unlike AddRowsToOilReport it adds no per-100 km
        ' value, no colouring and no total row.
        Try

            Dim row As DataGridViewRow, index As Integer = 0
            For i As Integer = 0 To oilList.Count - 1
                index = dgv.Rows.Add()
                row = dgv.Rows.Item(index)
                '行类型
                row.Cells("oilType").Value = (oilList(i).RunState.ToString())

                '开始时间
                row.Cells("startTime").Value = oilList(i).PreExtendInfo.SystemTime
                '结束时间
                row.Cells("endTime").Value = oilList(i).CurExtendInfo.SystemTime
                '时间差
                row.Cells("totalTime").Value = oilList(i).TotalTimeStr
                '开始油量
                row.Cells("startOil").Value = oilList(i).PreExtendInfo.CurrentOilStr
                '结束油量
                row.Cells("endOil").Value = oilList(i).CurExtendInfo.CurrentOilStr
                '油量差
                row.Cells("totalOil").Value = oilList(i).TotalOil.ToString("f2")

                '油量状态
                row.Cells("isSteal").Value = (oilList(i).OilState.ToString())

                row.Cells("extend").Value = "+"

                Dim distanceV As Single = 0
                ' The first row uses the record's own start and end distance. Each later row runs
                ' from the previous record's end to this record's end, so the distances chain
                ' together without gaps.
                If (i = 0) Then
                    row.Cells("startDis").Value = oilList(i).PreExtendInfo.CurrentDistanceStr
                    row.Cells("endDis").Value = oilList(i).CurExtendInfo.CurrentDistanceStr
                    row.Cells("totalDis").Value = oilList(i).TotalDistanceStr
                    distanceV = oilList(i).TotalDistance
                Else
                    row.Cells("startDis").Value = oilList(i - 1).CurExtendInfo.CurrentDistanceStr
                    row.Cells("endDis").Value = oilList(i).CurExtendInfo.CurrentDistanceStr
                    ' Distance is divided by 1000 here to give km. For example, a previous end of
                    ' 12,000 and a current end of 15,500 give 3.50.
                    distanceV = (oilList(i).CurExtendInfo.Distance - oilList(i - 1).CurExtendInfo.Distance) / 1000
                    row.Cells("totalDis").Value = distanceV.ToString("f2")

                End If

            Next


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddRowsToOilReports")
        End Try

    End Sub


    '增加行到油耗表，需要缩放成1.0公里的数据进行显示
    Public Sub AddRowsToOilReport(oilList As List(Of ClassExtendInfoReport), ByRef refTotalOil As Double, ByRef refTotalDistance As Double, ByRef refTotalTime As Double)

        ' Fills oilReportDgv from the time-sorted tmpList, colours rows by fuel state, appends a
        ' green total row and then fills the four category grids. It uses the list index i as the
        ' grid row index, so the grid must be empty on entry.
        Try
            Dim totalDistance As Single = 0
            Dim totalOil As Single = 0
            Dim totalTime As Single = 0

            Dim index As Integer = 0
            Dim oilType As String = "加油"
            For i As Integer = 0 To oilList.Count - 1
                index = Me.oilReportDgv.Rows.Add()
                Dim row As DataGridViewRow = Me.oilReportDgv.Rows.Item(index)
                '行类型
                row.Cells("oilType").Value = (oilList(i).RunState.ToString())

                '开始时间
                row.Cells("startTime").Value = oilList(i).PreExtendInfo.SystemTime
                '结束时间
                row.Cells("endTime").Value = oilList(i).CurExtendInfo.SystemTime
                '时间差
                row.Cells("totalTime").Value = oilList(i).TotalTimeStr
                '开始油量
                row.Cells("startOil").Value = oilList(i).PreExtendInfo.CurrentOilStr
                '结束油量
                row.Cells("endOil").Value = oilList(i).CurExtendInfo.CurrentOilStr
                '油量差
                row.Cells("totalOil").Value = oilList(i).TotalOil.ToString("f2")

                '油量状态
                row.Cells("isSteal").Value = (oilList(i).OilState.ToString())

                row.Cells("extend").Value = "+"

                Dim distanceV As Single = 0
                If (i = 0) Then
                    row.Cells("startDis").Value = oilList(i).PreExtendInfo.CurrentDistanceStr
                    row.Cells("endDis").Value = oilList(i).CurExtendInfo.CurrentDistanceStr
                    row.Cells("totalDis").Value = oilList(i).TotalDistanceStr
                    distanceV = oilList(i).TotalDistance
                Else
                    row.Cells("startDis").Value = oilList(i - 1).CurExtendInfo.CurrentDistanceStr
                    row.Cells("endDis").Value = oilList(i).CurExtendInfo.CurrentDistanceStr
                    distanceV = (oilList(i).CurExtendInfo.Distance - oilList(i - 1).CurExtendInfo.Distance) / 1000
                    row.Cells("totalDis").Value = distanceV.ToString("f2")

                End If


                ' Converting the Single to Integer rounds it, and a result of 0 below yields a
                ' consumption of 0 instead of a division.
                Dim distanceInt As Integer = oilList(i).TotalDistance

                ' A real refuel is rated over the stretch until the next refuel: the
                ' start-distance gap divided by 100000 gives hundreds of km. For example, starts
                ' at 50,000 and 350,000 give 3, and 60 L gives 20.00. The last refuel, with no
                ' later one, gets 0.
                If oilList(i).OilState = EnumOilState.OilIsAdd And oilList(i).TotalOil > 0 Then
                    Dim nextI As ClassExtendInfoReport = GetNextAddOil(i, oilList)
                    If Not nextI Is Nothing Then
                        Dim len As Double = (nextI.PreExtendInfo.Distance - oilList(i).PreExtendInfo.Distance) / 100000
                        Dim p As Double = Math.Abs(oilList(i).TotalOil / len)
                        row.Cells("oilPercent").Value = p.ToString("f2")
                    Else
                        row.Cells("oilPercent").Value = 0
                    End If

                Else
                    If distanceInt = 0 Then
                        row.Cells("oilPercent").Value = 0
                    Else
                        ' Other rows use their own distance in hundreds of km. For example, 12 L
                        ' over a rounded 150 gives 12 / 1.5 = 8.00.
                        Dim p As Double = Math.Abs(oilList(i).TotalOil / (distanceInt / 100))
                        row.Cells("oilPercent").Value = p.ToString("f2")
                    End If
                End If


                ' Only two kinds of state are coloured: OilError2 and OilError3 turn red, and the
                ' two threshold errors turn yellow. All other states keep the grid's default and
                ' alternating colours.
                Select Case oilList(i).OilState
                    Case EnumOilState.OilError2, EnumOilState.OilError3
                        SetRowColor(i, Color.Red)
                    Case EnumOilState.OilThresholdError1, EnumOilState.OilThresholdError2
                        SetRowColor(i, Color.Yellow)
                    Case EnumOilState.OilIsAdd
                    Case EnumOilState.OilIsNormal
                    Case EnumOilState.OilIsSub
                End Select


                ' These sums cover every listed event, abnormal ones included, and TotalOil keeps
                ' its sign.
                totalTime += oilList(i).TotalTime
                '总里程数
                totalDistance += oilList(i).TotalDistance
                '总加油
                totalOil += oilList(i).TotalOil
            Next

            '总加油
            Dim totalAddOil As Double = 0
            '总耗油
            Dim totalSubOil As Double = 0

            ' The total row's refuel and consumption figures come only from the two normal lists,
            ' so abnormal events are left out of them.
            For Each o As ClassExtendInfoReport In Me.oilReportManager.oilAddNormalList
                totalAddOil += o.TotalOil
            Next

            For Each o As ClassExtendInfoReport In Me.oilReportManager.oilSubNormalList
                totalSubOil += o.TotalOil
            Next

            refTotalOil = totalOil
            refTotalDistance = totalDistance
            refTotalTime = totalTime

            ' The total row lands at an index equal to the number of data rows. That puts it past
            ' the end of tmpList, so the click handler ignores it.
            index = Me.oilReportDgv.Rows.Add()
            AddRowsToTotalReportRowDgv(index, totalTime, totalDistance, totalOil, oilType, totalAddOil, totalSubOil)

            SetRowColor(index, Color.Green)

            ' Each category grid is filled straight from its manager list, not from the sorted
            ' tmpList.
            AddRowsToOilReports(Me.YDataGridViewOilAdd, Me.oilReportManager.oilAddNormalList)
            AddRowsToOilReports(Me.YDataGridViewOilSub, Me.oilReportManager.oilSubNormalList)

            AddRowsToOilReports(Me.YDataGridViewAbnormalOilAdd, Me.oilReportManager.oilAddUnNormalList)
            AddRowsToOilReports(Me.YDataGridViewAbnormalOilSub, Me.oilReportManager.oilSubUnNormalList)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddRowsToOilReport")
        End Try


    End Sub

    '查找下一个加油的点
    Public Function GetNextAddOil(ByVal startIndex As Integer, oilList As List(Of ClassExtendInfoReport)) As ClassExtendInfoReport
        ' A linear search that starts after startIndex and uses the same "refuel with positive
        ' amount" test as the caller. It returns Nothing when no later refuel exists.
        startIndex = startIndex + 1
        Do While (startIndex < oilList.Count)
            If oilList(startIndex).OilState = EnumOilState.OilIsAdd And oilList(startIndex).TotalOil > 0 Then
                Return oilList(startIndex)
            End If
            startIndex = startIndex + 1
        Loop

        Return Nothing
    End Function

    Public Sub AddRowsToTotalReportRowDgv(i As Integer, totalTime As Double, totalDistance As Double, totalOil As Double, oilType As String, totalAddOil As Double, totalSubOil As Double)

        Try
            ' Writes the summary into row i, reusing the data columns as labelled text cells:
            ' startOil holds the refuel total, endOil the absolute consumption total, and
            ' oilPercent the average.
            With Me.oilReportDgv.Rows.Item(i)
                '行类型
                .Cells("oilType").Value = "总计"
                '开始时间
                .Cells("startTime").Value = "开始时间：" & Me.UserControlDateTimePickerOilReport.StartTime
                '结束时间
                .Cells("endTime").Value = "结束时间：" & Me.UserControlDateTimePickerOilReport.EndTime
                '时间差
                .Cells("totalTime").Value = "小时数：" & ConvertSecondToHourStr(totalTime)

                .Cells("totalDis").Value = "总里程：" & totalDistance.ToString("f2")
                Dim rowCount As Integer = 0

                Dim totalOilDbl As Double = 0D

                Dim i1 As Integer = 0
                ' The average skips rows whose value is 0. For example, the values 8.00, 0 and
                ' 12.00 give rowCount 2 and an average of 10.00. With no non-zero rows, the cell
                ' shows 0.
                Do While i1 < i
                    With Me.oilReportDgv.Rows.Item(i1)
                        Dim ov As Double = CDbl(.Cells("oilPercent").Value)
                        If ov <> 0 Then
                            rowCount += 1
                            totalOilDbl += ov
                        End If
                    End With
                    i1 += 1
                Loop
                If rowCount <> 0 Then
                    .Cells("oilPercent").Value = "平均油耗：" & (totalOilDbl / rowCount).ToString("f2")
                Else
                    .Cells("oilPercent").Value = 0
                End If


                '总加油
                .Cells("startOil").Value = "总加油：" & totalAddOil.ToString("f1")
                '总减油
                .Cells("endOil").Value = "总耗油：" & Math.Abs(totalSubOil).ToString("f1")
            End With


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddRowsToTotalReportRowDgv")
        End Try

    End Sub


    '设置行的背景颜色
    Public Sub SetRowColor(i As Integer, co As Color)

        ' Paints every column except "extend". A per-cell style overrides the grid's alternating
        ' row colour.
        Try
            With Me.oilReportDgv.Rows.Item(i)
                '行类型
                .Cells("oilType").Style.BackColor = co
                '开始时间
                .Cells("startTime").Style.BackColor = co
                '结束时间
                .Cells("endTime").Style.BackColor = co
                '时间差
                .Cells("totalTime").Style.BackColor = co
                '开始油量
                .Cells("startOil").Style.BackColor = co
                '结束油量
                .Cells("endOil").Style.BackColor = co
                '油量差
                .Cells("totalOil").Style.BackColor = co
                '开始里程
                .Cells("startDis").Style.BackColor = co
                '结束里程
                .Cells("endDis").Style.BackColor = co
                '差值 之和等于
                .Cells("totalDis").Style.BackColor = co

                .Cells("oilPercent").Style.BackColor = co
                '油量状态
                .Cells("isSteal").Style.BackColor = co
            End With


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetRowColor")
        End Try

    End Sub

    Private Function ConvertSecondToHourStr(ByVal secs As Integer) As String
        ' Splits seconds into hours, minutes and seconds. For example, 3725 gives 1, 2 and 5.
        Dim h As Integer = secs \ 3600
        Dim m As Integer = secs \ 60 - 60 * h
        Dim s As Integer = secs - 3600 * h - 60 * m
        Return String.Format("{0}时{1}分{2}秒", h, m, s)
    End Function


    Public Function GetDisplayDetails(vehicleNo As String) As String
        ' Combines the plate, eight spaces and the date picker's summary text for the title and
        ' the label.
        Return "油耗表 车牌号：" & vehicleNo & Space(8) & UserControlDateTimePickerOilReport.ReportTotalString
    End Function


    Private Sub oilDgv_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles oilDgv.DataBindingComplete
        DisplayDatagridViewHeader(Me.oilDgv)
    End Sub

    Private Sub 保存ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存ToolStripMenuItem.Click

    End Sub

    Private Sub ButtonTrAckPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTrAckPlay.Click
        ' A new track window is created on each click, so each playback gets its own form and its
        ' own worker.
        Try

            '打开轨迹显示
            With New FrmTrack
                If Not (.IsHandleCreated) Then
                    .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.Document
                    .Show(Pelnera.FrmMain.DockPanelMain)
                End If
                .BtnTrackDownload.Enabled = False
                .btnTrackPlay.Enabled = True
                .DataGridViewTrack.Columns.Clear()
                Dim dataTableForTrack As New DataTable
                ' Works on a copy so the coordinate correction below does not change the values
                ' that the chart and oilDgv are bound to.
                dataTableForTrack = Me.fullListDataTable.Copy

                Dim gFlag As NetLibrary.Mapx.EnumIsGoogleMap = isGoogleSateMap


                For Each r As DataRow In dataTableForTrack.Rows
                    Dim lng As Double = r("lng")
                    Dim lat As Double = r("lat")

                    ' Each row's longitude and latitude are adjusted in place according to the
                    ' map-type flag before binding.
                    NetLibrary.Mapx.CorrectLngLat(gFlag, lng, lat)

                    r("lng") = lng
                    r("lat") = lat
                Next

                .DataGridViewTrack.DataSource = dataTableForTrack
                SetDgvForOil(.DataGridViewTrack)

                .Text = VInfo.VehicleNO & "轨迹回放"

                ' Passes the list stored by the last DoWork. Before any run has finished it is the
                ' empty list the field starts with.
                If Not (.BackgroundWorkerBatchForOilTrack.IsBusy) Then
                    .BackgroundWorkerBatchForOilTrack.WorkerReportsProgress = True
                    .BackgroundWorkerBatchForOilTrack.RunWorkerAsync(Me.ptslist)
                End If
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonTrAckPlay_Click")
        End Try


    End Sub

    Private Sub 保存为EXCELToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存为EXCELToolStripMenuItem.Click
        ' Exports the raw per-message grid; the report grids use the EXCEL and TXT items further
        ' down.
        ExportDataGridViewToExcel(Me.oilDgv, "扩展信息报表", "扩展信息报表")
    End Sub

    Private Sub 保存为文本ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存为文本ToolStripMenuItem.Click
        Dim str As String = ExportDataGridViewToTxtFile(Me.oilDgv, "扩展信息报表")

        ShowReportTxt(str, "扩展信息报表")
    End Sub


    '点击按钮呼出详细信息
    Private Sub oilReportDgv_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles oilReportDgv.CellClick
        ' Opens a modal table of the raw messages behind one report row.
        Try
            Dim colName As String = oilReportDgv.Columns(e.ColumnIndex).Name
            If colName = "extend" Then
                '展开详细里面
                If e.RowIndex < tmpList.Count Then

                    Dim ele As ClassExtendInfoReport = tmpList(e.RowIndex)
                    Dim t As New DataTable

                    ' The report's Tag is read as the list of messages that make up that event.
                    Dim oilInfos As List(Of ClassSendMsg) = ele.Tag

                    InitDataTable(t)
                    ' Fills a new table rather than fullListDataTable, so the main chart and grids
                    ' are untouched. The map flag is read again here on the UI thread.
                    AddRowsToDataTable(oilInfos, t, IsGoogleMap(_frmGisClientNew.GMapMain))

                    With FormShowDetailsOil
                        .DataGridView1.DataSource = t
                        SetDgvForOil(.DataGridView1)
                        .ShowDialog()
                    End With

                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "oilReportDgv_CellClick")
        End Try
    End Sub

    Private Sub oilReportDgv_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles oilReportDgv.DataBindingComplete
        DisplayDatagridViewHeader(Me.oilReportDgv)
    End Sub

    Private Sub EXCELToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EXCELToolStripMenuItem.Click
        ExportDataGridViewToExcel(Me.oilReportDgv, "信息统计报表", "信息统计报表")
    End Sub

    Private Sub TXTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXTToolStripMenuItem.Click
        Dim str As String = ExportDataGridViewToTxtFile(Me.oilReportDgv, "信息统计报表")

        ShowReportTxt(str, "信息统计报表")
    End Sub


    Private Sub oilReportDgv_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles oilReportDgv.RowsAdded
        Try
            ' Numbers each newly added row's header as AddRowsToOilReport and AddRowsToOilReports
            ' add rows one at a time.
            DisplayDatagridViewRowHeader(Me.oilReportDgv, e.RowIndex, "oilReportDgv_RowsAdded")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "oilReportDgv_RowsAdded")
        End Try
    End Sub

    Private Sub ChartReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChartReport.Click
        ' Giving the chart focus on click lets it receive the KeyDown and MouseWheel events
        ' handled below.
        Me.ChartReport.Focus()
    End Sub

    '鼠标移动时，显示详细信息

    Private Sub ChartReport_GetToolTipText(ByVal sender As Object, ByVal e As System.Windows.Forms.DataVisualization.Charting.ToolTipEventArgs) Handles ChartReport.GetToolTipText

        ' PointIndex is negative when the mouse is not over a data point, and then no tooltip is
        ' set.
        Dim i As Integer = e.HitTestResult.PointIndex

        If i < 0 Then Exit Sub

        Try
            If e.HitTestResult.Series Is Nothing Then
                Exit Sub
            End If

            With Me.fullListDataTable
                ' The point index is used directly as a row index. That works because every series
                ' was bound to all rows in table order, and the count check guards against a table
                ' that changed after binding.
                If .Rows.Count > i Then
                    Dim dateTimeV As DateTime = .Rows(i).Item("currentTime")
                    '油耗，速度，温度，重量，压力，点火
                    Dim currentInfo As String = ""

                    currentInfo = "ColumnOil"
                    Dim oilV As String = .Rows(i).Item(currentInfo) & "升"
                    currentInfo = "speed"
                    Dim speedV As String = .Rows(i).Item(currentInfo) & "KM/H"
                    currentInfo = "ColumnDistance"
                    Dim distanceV As String = .Rows(i).Item(currentInfo) & "KM"
                    currentInfo = "colIsValide"
                    Dim powerOn As String = .Rows(i).Item(currentInfo)
                    ' The ignition value is compared as text: "1" shows as on and anything else as
                    ' off.
                    If (powerOn = "1") Then
                        powerOn = "是"
                    Else
                        powerOn = "否"
                    End If
                    If My.Settings.appShowTempReport Then

                        currentInfo = "ColumnTemp"
                        Dim tempV As String = .Rows(i).Item(currentInfo)

                        ' The tooltip puts each field on its own line, while the label below
                        ' repeats the same text on one line.
                        e.Text = String.Format("时间:{0}油量:{1}里程:{2}速度:{3}是否点火:{4}温度：{5}",
                                               dateTimeV.ToString & vbCrLf, oilV & vbCrLf, distanceV & vbCrLf, speedV & vbCrLf, powerOn & vbCrLf, tempV)
                        Me.LabelDEmo.Text = String.Format("时间:{0}油量:{1}里程:{2}速度:{3}是否点火:{4}温度：{5}",
                                               dateTimeV.ToString, oilV, distanceV, speedV, powerOn, tempV)
                    Else

                        e.Text = String.Format("时间:{0}油量:{1}里程:{2}速度:{3}是否点火:{4}",
                                               dateTimeV.ToString & vbCrLf, oilV & vbCrLf, distanceV & vbCrLf, speedV & vbCrLf, powerOn & vbCrLf)
                        Me.LabelDEmo.Text = String.Format("时间:{0}油量:{1}里程:{2}速度:{3}是否点火:{4}",
                                               dateTimeV.ToString, oilV, distanceV, speedV, powerOn)
                    End If

                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ChartReport_GetToolTipText")
        End Try

    End Sub

    '处理按键
    Private Sub ChartReport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ChartReport.KeyDown
        Try
            ' Left and Right scroll the time axis a large step and the Page keys a small step. The
            ' second Select handles different keys, so each key press moves only one axis.
            With ChartReport.ChartAreas("ChartAreaOil").AxisX.ScaleView
                Select Case e.KeyCode
                    Case (Keys.Right)
                        .Scroll(DataVisualization.Charting.ScrollType.LargeIncrement)
                    Case (Keys.Left)
                        .Scroll(DataVisualization.Charting.ScrollType.LargeDecrement)
                    Case (Keys.PageDown)
                        .Scroll(DataVisualization.Charting.ScrollType.SmallIncrement)
                    Case (Keys.PageUp)
                        .Scroll(DataVisualization.Charting.ScrollType.SmallDecrement)
                End Select
            End With

            With ChartReport.ChartAreas("ChartAreaOil").AxisY.ScaleView
                Select Case e.KeyCode
                    Case (Keys.Up)
                        .Scroll(DataVisualization.Charting.ScrollType.SmallIncrement)
                    Case (Keys.Down)
                        .Scroll(DataVisualization.Charting.ScrollType.SmallDecrement)
                    Case (Keys.Home)
                        .Scroll(DataVisualization.Charting.ScrollType.LargeIncrement)
                    Case (Keys.End)
                        .Scroll(DataVisualization.Charting.ScrollType.LargeDecrement)
                End Select
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ChartReport_KeyDown")
        End Try

    End Sub

    '处理按键,必须一定重载，要不然是没有用的
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Returning False for the arrow keys stops the form from using them to move focus, so they
        ' reach ChartReport_KeyDown. Every other key keeps the default dialog handling.
        If (keyData = Keys.Left) Or (keyData = Keys.Right) Or (keyData = Keys.Up) Or (keyData = Keys.Down) Then
            Return False
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    '鼠标滚轮处理
    Private Sub ChartReport_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ChartReport.MouseWheel

        Try
            ' Before the first report is drawn the chart has no "ChartAreaOil", so the wheel does
            ' nothing until then.
            Dim c_a As DataVisualization.Charting.ChartArea = Me.ChartReport.ChartAreas.FindByName("ChartAreaOil")
            If c_a Is Nothing Then Exit Sub

            With Me.ChartReport.ChartAreas("ChartAreaOil").AxisY.ScaleView
                ' The wheel only scrolls the Y view: forward scrolls up one small step and
                ' backward scrolls down.
                If e.Delta > 0 Then
                    .Scroll(DataVisualization.Charting.ScrollType.SmallIncrement)
                Else
                    .Scroll(DataVisualization.Charting.ScrollType.SmallDecrement)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ChartReport_MouseWheel")
        End Try

    End Sub


    Private Sub oilReportManager_totalReport(o As Object, totalReport As ClassExtendInfoReport) Handles oilReportManager.totalReport
    End Sub


End Class
