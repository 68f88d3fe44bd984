' Builds a fuel report for one vehicle over a chosen time range: a timeline chart, a raw data
' grid, a report grid of fuel events, and four grids that split those events into normal and
' abnormal refuels and drains. The download button only sends a batch-oil request through
' FrmPosition; the work starts when a list of ClassSendMsg records is assigned to SetExtendInfo.
' That setter starts BAckgroundWorkerOil, whose DoWork fills fullListDataTable and runs
' oilReportManager. Completion is passed back to the UI thread, where BatchOilRunComplete draws
' the chart and BatchOilReport fills the event grids. fullListDataTable, ptslist and tmpList are
' shared state read later by the tooltip, track playback and detail pop-up handlers.
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx
Partial Public Class FormOilReport
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' Plate number shown in the title and label text; it keeps this placeholder until SetVno is
    ''' called.
    ''' </summary>
    Private vno As String = "无"
    ''' <summary>
    ''' Track points collected by the last DoWork run, later passed to the track playback worker in
    ''' ButtonTrAckPlay_Click.
    ''' </summary>
    Private ptslist As New List(Of GMap.NET.PointLatLng)
    ''' <summary>
    ''' Classifies fuel events for the worker; after BatchOilReport runs, its four normal and
    ''' abnormal lists feed every report grid.
    ''' </summary>
    Private WithEvents oilReportManager As New WindowsControlLibrary.ClassOilReportManager
    ''' <summary>
    ''' One row per received record, with currentTime, ColumnOil, speed, ColumnDistance,
    ''' colIsValide, lat and lng columns and others. It is filled on the worker thread, then bound
    ''' to the chart series and oilDgv, and read by the tooltip and track playback.
    ''' </summary>
    Private fullListDataTable As New DataTable
    Private mouseLocation As New Point


    ''' <summary>
    ''' Gives the raw grid its style, builds the same column layout in all five report grids, and
    ''' prepares the columns of fullListDataTable. Download is enabled only when the user's
    ''' OilReport right is set.
    ''' </summary>
    Private Sub FormOilReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles MyBase.Load
        Try
            ' Permission check: users without the oil report right can still open the form but
            ' cannot request data.
            ButtonDownloadOil.Enabled = FrmMain.UserInfo.OilReport

            With oilDgv
                .Dock = DockStyle.Fill
                .ContextMenuStrip = Me.ContextMenuStripSaveDgv
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False
                Dim rowStyle As New DataGridViewCellStyle
                rowStyle.BackColor = Color.AliceBlue
                .AlternatingRowsDefaultCellStyle = rowStyle
            End With

            ' Each report grid gets the same named columns, because AddRowsToOilReports and
            ' SetRowColor address cells by these names.
            InitDgvForOilReport(oilReportDgv)
            InitDgvForOilReport(YDataGridViewAbnormalOilAdd)
            InitDgvForOilReport(YDataGridViewAbnormalOilSub)
            InitDgvForOilReport(YDataGridViewOilAdd)
            InitDgvForOilReport(YDataGridViewOilSub)

            LabelDisplayDetails.Text = GetDisplayDetails("无")
            ' The table's columns must exist before DoWork adds rows and before the chart binds to
            ' column names such as currentTime and ColumnOil.
            InitDataTable(fullListDataTable)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormOilReport_Load")
        End Try
    End Sub

    ''' <summary>
    ''' Adds twelve text columns and one command column named extend to a grid. The column names are
    ''' the keys used by the row-filling, coloring, total and click handlers, so renaming one here
    ''' means renaming it in all of those places. Calling it twice on the same grid adds the columns
    ''' a second time, because existing columns are not cleared.
    ''' </summary>
    Sub InitDgvForOilReport(ByVal dgv As DataGridView)
        Try
            With dgv
                .Dock = DockStyle.Fill
                .ContextMenuStrip = Me.ContextMenuStripSaveDgv
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False
                .Rows.Clear()

                Dim dcl As DataGridViewColumn
                dcl = CreateDataGridColumn(80, "oilType", "行驶状态")
                .Columns.Add(dcl)
                dcl = CreateDataGridColumn(220, "startTime", "开始时间")
                .Columns.Add(dcl)
                dcl = CreateDataGridColumn(220, "endTime", "结束时间")
                .Columns.Add(dcl)
                dcl = CreateDataGridColumn(180, "totalTime", "时间差")
                .Columns.Add(dcl)
                dcl = CreateDataGridColumn(140, "startOil", "开始油量")
                .Columns.Add(dcl)
                dcl = CreateDataGridColumn(140, "endOil", "结束油量")
                .Columns.Add(dcl)
                dcl = CreateDataGridColumn(60, "totalOil", "油量差")
                .Columns.Add(dcl)
                dcl = CreateDataGridColumn(80, "startDis", "开始里程")
                .Columns.Add(dcl)
                dcl = CreateDataGridColumn(80, "endDis", "结束里程")
                .Columns.Add(dcl)
                dcl = CreateDataGridColumn(160, "totalDis", "里程差")
                .Columns.Add(dcl)
                dcl = CreateDataGridColumn(160, "oilPercent", "百公里油耗")
                .Columns.Add(dcl)
                dcl = CreateDataGridColumn(80, "isSteal", "油量状态")
                .Columns.Add(dcl)

                ' The extend button column is the click target in oilReportDgv_CellClick, which
                ' opens the raw records behind a report row.
                dcl = CreateDataGridColumnCmd(60, "extend", "展开")
                .Columns.Add(dcl)

                Dim rowStyle As New DataGridViewCellStyle
                rowStyle.BackColor = Color.AliceBlue
                .AlternatingRowsDefaultCellStyle = rowStyle
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitDgvForOilReport")
        End Try
    End Sub

    ''' <summary>
    ''' Sets the plate number that later titles and the summary label use, and refreshes the label
    ''' right away.
    ''' </summary>
    Public Sub SetVno(ByVal vehicleNo As String)

        vno = vehicleNo
        LabelDisplayDetails.Text = GetDisplayDetails(vehicleNo)
    End Sub
    ''' <summary>
    ''' Vehicle data. fullCostOil sets the thresholds in DoWork and the chart's Y maximum, and
    ''' VehicleNO titles the track window.
    ''' </summary>
    Private vinfoValue As New ClassVehicleInfo
    Public Property VInfo() As ClassVehicleInfo
        Get
            Return vinfoValue
        End Get
        Set(ByVal value As ClassVehicleInfo)
            vinfoValue = value
        End Set
    End Property

    ''' <summary>
    ''' Clears the previous report grids and, if the range is valid, sends a batch-oil request
    ''' through FrmPosition. The data itself arrives later through SetExtendInfo.
    ''' </summary>
    Private Sub ButtonDownloadOil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles ButtonDownloadOil.Click
        Try
            Me.oilReportDgv.Rows.Clear()
            Me.YDataGridViewAbnormalOilAdd.Rows.Clear()
            Me.YDataGridViewAbnormalOilSub.Rows.Clear()
            Me.YDataGridViewOilAdd.Rows.Clear()
            Me.YDataGridViewOilSub.Rows.Clear()

            Dim sTime As DateTime = Me.UserControlDateTimePickerOilReport.StartTime
            Dim eTime As DateTime = Me.UserControlDateTimePickerOilReport.EndTime
            ' Equal or reversed times are rejected. For example, a start of 10:00 and an end of
            ' 10:00 shows the error box and sends nothing.
            If sTime < eTime Then
                With FrmPosition
                    .CmdType = EnumCommCmd.BatchOil
                    .StartTime = sTime
                    .EndTime = eTime
                    ' The first time, FrmPosition is shown with FrmMain as its owner; if it is
                    ' already visible it is just brought up again.
                    If (.Visible = False) Then
                        .Show(FrmMain)
                    Else
                        .Show()
                    End If
                End With

                ' The title and label are refreshed with the current plate and the picker's range
                ' summary.
                Me.Text = GetDisplayDetails(vno)
                LabelDisplayDetails.Text = Me.Text
            Else
                MsgBox("开始时间与结束时间选择有问题！", MsgBoxStyle.Critical, GetDisplayTitle())
                Exit Sub
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonDownloadOil_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the chart's definition and data as XML through the chart serializer. The dialog is
    ''' shared with the image save, so its filter is set again each time.
    ''' </summary>
    Private Sub 保存到文件ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存到文件ToolStripMenuItem.Click
        Try
            Dim sf As SaveFileDialog = Me.SaveFileDialogOil
            sf.Filter = "xml file(*.xml)|*.xml"
            Dim reslut As DialogResult = sf.ShowDialog()
            If reslut = Windows.Forms.DialogResult.OK Then
                Dim filename As String = sf.FileName
                Me.ChartReport.Serializer.Save(filename)
            End If
            sf = Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "保存到文件ToolStripMenuItem_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the chart as a JPEG image, using the same shared dialog with a JPEG filter.
    ''' </summary>
    Private Sub 保存图形ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存图形ToolStripMenuItem.Click
        Try
            Dim sf As SaveFileDialog = Me.SaveFileDialogOil
            sf.Filter = "xml file(*.jpeg)|*.jpeg"
            Dim reslut As DialogResult = sf.ShowDialog()
            If reslut = Windows.Forms.DialogResult.OK Then
                Dim filename As String = sf.FileName
                Me.ChartReport.SaveImage(filename, Imaging.ImageFormat.Jpeg)
            End If
            sf.RestoreDirectory = True
            sf = Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "保存图形ToolStripMenuItem_Click")
        End Try

    End Sub

    ''' <summary>
    ''' Passing True shows the print dialog before printing the chart.
    ''' </summary>
    Private Sub 打印ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打印ToolStripMenuItem.Click
        Try
            With Me.ChartReport
                .Printing.Print(True)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "打印ToolStripMenuItem_Click")
        End Try

    End Sub

    ''' <summary>
    ''' Receives the downloaded record list. Its setter starts the whole report pipeline.
    ''' </summary>
    Private setExtendInfoValue As New List(Of ClassSendMsg)
    Public Property SetExtendInfo() As List(Of ClassSendMsg)
        Get
            Return setExtendInfoValue
        End Get
        Set(ByVal value As List(Of ClassSendMsg))
            ' The list is stored first, so the getter returns it even when no report is built.
            setExtendInfoValue = value
            Try
                Dim pointsCounts As List(Of ClassSendMsg) = value
                ' An empty result only shows a "no data" message; the chart and grids keep their
                ' previous content.
                If pointsCounts.Count = 0 Then
                    MsgBox(My.Resources.strNoDataFound, MsgBoxStyle.Information, My.Resources.strAppTitle)
                    Exit Property
                End If
                With Me.BAckgroundWorkerOil
                    ' If a previous batch is still running, the new list is stored but not
                    ' processed, and no message is shown.
                    If (Not .IsBusy) Then
                        Me.ProgressBarDownload.Value = 0
                        ' Grids are unbound before the worker starts, because DoWork adds rows to
                        ' fullListDataTable from another thread while oilDgv would otherwise still
                        ' display it.
                        Me.oilDgv.DataSource = Nothing
                        Me.oilReportDgv.DataSource = Nothing
                        Dim b As Boolean = False
                        ' The map type is read here on the UI thread and passed in, so the worker
                        ' does not touch the map control.
                        b = (IsGoogleMap(FrmGisClientNew.GMapMain))
                        ' The worker gets one argument, so it is packed as element 0 = record list
                        ' and element 1 = map flag, the order DoWork unpacks.
                        Dim itemMap(1) As Object
                        itemMap(0) = value
                        itemMap(1) = b
                        .RunWorkerAsync(itemMap)
                    End If
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "setExtendInfoValue")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Runs on the worker thread. It fills fullListDataTable and ptslist from the records, then has
    ''' oilReportManager classify fuel events against thresholds derived from the tank size. It
    ''' returns a two-element Single array that BatchOilRunComplete reads as start and end distance.
    ''' </summary>
    Private Sub BAckgroundWorkerOil_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) _
        Handles BAckgroundWorkerOil.DoWork
        Try
            Dim pointsCounts As List(Of ClassSendMsg) = e.Argument(0)
            ' The Boolean map flag from the setter is turned into the enum that the row builder
            ' uses for coordinate handling.
            Dim im As EnumIsGoogleMap = CByte(e.Argument(1))
            If pointsCounts.Count = 0 Then
                Exit Sub
            End If

            Dim latslngs As List(Of GMap.NET.PointLatLng) = New List(Of GMap.NET.PointLatLng)

            ' The running distance starts at the first record's Distance divided by 1000, the same
            ' scale the grid uses for kilometers. For example, 152300 becomes 152.3.
            Dim oldDisValue As Single = CSng(pointsCounts.Item(0).Distance / 1000)
            Dim oldOilValue As Single = CSng(0)
            ' Besides filling the table and the point list, this call gets the worker, so it can
            ' report progress to ProgressBarDownload. The values of oldDisValue and oldOilValue
            ' after the call are what this method returns.
            AddRowsToDataTable(pointsCounts, oldDisValue, oldOilValue, im, latslngs, Me.fullListDataTable, Me.BAckgroundWorkerOil)

            ' Fuel change thresholds are percentages of the tank size read from the ini file. For
            ' example, fullCostOil 200 with oaPara 10 gives an add threshold of 200 * 10 / 100 =
            ' 20.
            oaPara = iniManager.ReadIniValue(ClassIniManager.EnumINI.oilAddValue)
            osPara = iniManager.ReadIniValue(ClassIniManager.EnumINI.oilSubValue)
            Dim oilAddValue As Double = Convert.ToDouble(VInfo.fullCostOil) * oaPara / 100
            Dim oilSubValue As Double = Convert.ToDouble(VInfo.fullCostOil) * osPara / 100
            ' Fills the manager's four event lists that BatchOilReport reads on the UI thread.
            ' appFilterCount comes from the application settings.
            oilReportManager.BatchOilReport(pointsCounts, oilAddValue, oilSubValue, My.Settings.appFilterCount)

            ' Assigned only after the list is fully built, so track playback never sees a partly
            ' filled list from this run.
            Me.ptslist = latslngs
            ' srr(0) is the distance handed in at the start, and srr(1) is the value left in
            ' oldOilValue after AddRowsToDataTable. BatchOilRunComplete uses them as the secondary
            ' axis range and the total mileage. If an exception is logged above, e.Result stays
            ' Nothing.
            Dim srr(1) As Single
            srr(0) = oldDisValue
            srr(1) = oldOilValue
            e.Result = srr
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BAckgroundWorkerOil_DoWork")
        End Try

    End Sub

    ''' <summary>
    ''' Percentages read from the ini file on each run and kept in fields. oaPara sets the add
    ''' threshold and osPara the drain threshold.
    ''' </summary>
    Private oaPara As Double
    Private osPara As Double
    Private iniManager As New ClassIniManager("pelnera")

    ''' <summary>
    ''' Returns the absolute rate of fuel change between two records per FILETIME tick (100 ns), or
    ''' -1 when both have the same time. For example, 50 to 48 over 10 s gives 2 / 100,000,000 =
    ''' 2E-08.
    ''' </summary>
    Public Function GetKValue(ByVal p1 As ClassSendMsg, ByVal p2 As ClassSendMsg) As Single
        Dim fp1 As Long
        Dim fp2 As Long
        Try
            ' Equal times would divide by zero, so -1 marks that case.
            If p1.SystemTime <> p2.SystemTime Then
                fp1 = p1.SystemTime.ToFileTimeUtc()
                fp2 = p2.SystemTime.ToFileTimeUtc()
                Return Math.Abs((p2.Oil - p1.Oil) / (fp2 - fp1))
            Else
                Return -1
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetKValue")
        End Try
    End Function

    Private Sub BAckgroundWorkerOil_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) _
            Handles BAckgroundWorkerOil.ProgressChanged
        ' Called on the UI thread for progress that AddRowsToDataTable reports through the worker.
        Me.ProgressBarDownload.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' The merged and sorted event list behind oilReportDgv. Row i of that grid shows tmpList(i),
    ''' which oilReportDgv_CellClick relies on to find a row's records.
    ''' </summary>
    Dim tmpList As New List(Of ClassExtendInfoReport)

    ''' <summary>
    ''' The result is moved to a thread-pool thread and then back through BeginInvoke, so the chart
    ''' rebuild is queued on the UI thread rather than run inside this event.
    ''' </summary>
    Private Sub BAckgroundWorkerOil_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
            Handles BAckgroundWorkerOil.RunWorkerCompleted
        'UI Visable Invoke
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.BatchOilRunCompleteInvoke, e.Result)
    End Sub

    ''' <summary>
    ''' Sends BatchOilRunComplete to the UI thread when called from another thread. A direct call on
    ''' the UI thread runs it in place.
    ''' </summary>
    Sub BatchOilRunCompleteInvoke(ByVal o As Object)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateInvokeObject(AddressOf Me.BatchOilRunComplete), New Object() {o})
        Else
            Me.BatchOilRunComplete(o)
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the chart from fullListDataTable, binds the raw grid, and then fills the report
    ''' grids. Everything is cleared first, so each report replaces the last.
    ''' </summary>
    Sub BatchOilRunComplete(ByVal o As Object)
        Try
            ' If DoWork failed, o is Nothing and indexing rlist throws. The catch below logs it
            ' and the chart is left cleared or half built.
            Dim rlist As Single() = CType(o, Single())
            ' Total mileage as end minus start, converted to Integer with VB rounding. For
            ' example, 1300.2 - 1234.5 = 65.7 becomes 66.
            Dim newDisValue As Integer = rlist(1) - rlist(0)
            Dim carea As DataVisualization.Charting.ChartArea
            With Me.ChartReport
                .ChartAreas.Clear()
                .Series.Clear()
                .Legends.Clear()
                ' All series share this one legend and chart area. The names ChartAreaOil and
                ' LegendOil are looked up again by the key, wheel and series code.
                Dim l As DataVisualization.Charting.Legend = .Legends.Add("LegendOil")

                carea = .ChartAreas.Add("ChartAreaOil")
                Dim doilTmp As DataVisualization.Charting.Series = .Series.Add("SeriesOil")
                With doilTmp
                    .ChartArea = carea.Name
                    .Legend = "LegendOil"
                    .LegendText = "油耗"
                    .Color = Color.Red
                End With

                Dim speedTmp As DataVisualization.Charting.Series = .Series.Add("SeriesSpeed")
                With speedTmp
                    .ChartArea = carea.Name
                    .Legend = "LegendOil"
                    .LegendText = "速度"
                    .Color = Color.Green
                End With

                Dim ddxTmp As DataVisualization.Charting.Series = .Series.Add("SeriesDistance")
                With ddxTmp
                    .ChartArea = carea.Name
                    .Legend = "LegendOil"
                    .LegendText = "里程"
                    .Color = Color.Blue
                End With

                Dim poweronTmp As DataVisualization.Charting.Series = .Series.Add("SeriesPowerOn")
                With poweronTmp
                    .ChartArea = carea.Name
                    .Legend = "LegendOil"
                    .LegendText = "点火"
                    .Color = Color.Gold
                End With

                ' The temperature series exists only when appShowTempReport is on, and the binding
                ' and tooltip code check the same setting before touching it.
                If My.Settings.appShowTempReport = True Then
                    Dim tempTmp As DataVisualization.Charting.Series = .Series.Add("SeriesTemp")
                    With tempTmp
                        .ChartArea = carea.Name
                        .Legend = "LegendOil"
                        .LegendText = "温度"
                        .Color = Color.Purple
                    End With
                End If

                Dim weightTmp As DataVisualization.Charting.Series = .Series.Add("SeriesWeight")
                With weightTmp
                    .ChartArea = carea.Name
                    .Legend = "LegendOil"
                    .LegendText = "重量"
                    .Color = Color.Black
                End With

                Dim presureTmp As DataVisualization.Charting.Series = .Series.Add("SeriesPresure")
                With presureTmp
                    .ChartArea = carea.Name
                    .Legend = "LegendOil"
                    .LegendText = "气压"
                    .Color = Color.Olive
                End With

                With carea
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

                    ' Secondary axis grid, used only by the distance series.
                    With .AxisY2.MajorGrid '次坐标内格线
                        .LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                        .LineColor = Color.DarkGray
                    End With


                    .CursorX.AutoScroll = True
                    .CursorX.IsUserEnabled = True
                    .CursorX.IsUserSelectionEnabled = True
                    .CursorX.AxisType = DataVisualization.Charting.AxisType.Primary
                    ' Cursor steps snap to hours on the time axis.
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

                    ' Labels are placed hourly from the first point, shown as date plus hour and
                    ' minute.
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
                    ' The fuel axis tops out at the tank size when it is above 150, otherwise at
                    ' 150. For example, a 120 L tank still gets a 0 to 150 axis.
                    If VInfo.fullCostOil > 150 Then
                        .AxisY.Maximum = Convert.ToDouble(VInfo.fullCostOil)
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
                    ' Every series binds to the same rows in the same order. The tooltip handler
                    ' uses this to map a point index straight to a row of fullListDataTable.
                    .Points.DataBind(Me.fullListDataTable.Select(), "currentTime", "ColumnOil", "")
                    .XValueMember = "currentTime" '必须赋给x轴值
                End With

                With .Series("SeriesSpeed")
                    .XAxisType = DataVisualization.Charting.AxisType.Primary
                    .YAxisType = DataVisualization.Charting.AxisType.Primary
                    .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                    .YValueType = DataVisualization.Charting.ChartValueType.Int32
                    .ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                    .Points.DataBind(Me.fullListDataTable.Select(), "currentTime", "speed", "")
                    .XValueMember = "currentTime" '必须赋给x轴值
                End With

                If My.Settings.appShowTempReport = True Then
                    With .Series("SeriesTemp")
                        .XAxisType = DataVisualization.Charting.AxisType.Primary
                        .YAxisType = DataVisualization.Charting.AxisType.Primary
                        .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                        .YValueType = DataVisualization.Charting.ChartValueType.Int32
                        .ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                        .Points.DataBind(Me.fullListDataTable.Select(), "currentTime", "ColumnTemp", "")
                        .XValueMember = "currentTime" '必须赋给x轴值
                    End With
                End If

                With .Series("SeriesDistance")
                    .XAxisType = DataVisualization.Charting.AxisType.Primary
                    ' Distance is in kilometers, far above fuel or speed values, so it uses the
                    ' secondary axis whose range is set below.
                    .YAxisType = DataVisualization.Charting.AxisType.Secondary
                    .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                    .YValueType = DataVisualization.Charting.ChartValueType.Int32
                    .ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                    .Points.DataBind(Me.fullListDataTable.Select(), "currentTime", "ColumnDistance", "")
                    .XValueMember = "currentTime" '必须赋给x轴值
                End With
                With .Series("SeriesPowerOn")
                    .XAxisType = DataVisualization.Charting.AxisType.Primary
                    .YAxisType = DataVisualization.Charting.AxisType.Primary
                    .YValueType = DataVisualization.Charting.ChartValueType.Int32
                    .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                    .ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                    ' Ignition state is drawn from colIsValide, which the tooltip treats as "1"
                    ' for on.
                    .Points.DataBind(Me.fullListDataTable.Select(), "currentTime", "colIsValide", "")
                    .XValueMember = "currentTime" '必须赋给x轴值
                End With

                With .Series("SeriesWeight")
                    .XAxisType = DataVisualization.Charting.AxisType.Primary
                    .YAxisType = DataVisualization.Charting.AxisType.Primary
                    .YValueType = DataVisualization.Charting.ChartValueType.Double
                    .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                    .ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                    .Points.DataBind(Me.fullListDataTable.Select(), "currentTime", "columnWeight", "")
                    .XValueMember = "currentTime" '必须赋给x轴值
                End With


                With .Series("SeriesPresure")
                    .XAxisType = DataVisualization.Charting.AxisType.Primary
                    .YAxisType = DataVisualization.Charting.AxisType.Primary
                    .YValueType = DataVisualization.Charting.ChartValueType.Double
                    .XValueType = DataVisualization.Charting.ChartValueType.DateTime
                    .ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                    .Points.DataBind(Me.fullListDataTable.Select(), "currentTime", "Columnpresure", "")
                    .XValueMember = "currentTime" '必须赋给x轴值
                End With

                ' The distance axis is padded by one kilometer on each side of the run's range.
                ' For example, 1234.5 and 1300.2 become 1234 and 1300 after CLng's banker's
                ' rounding, giving 1233 to 1301.
                With carea.AxisY2
                    .Title = "里程"
                    .ToolTip = "里程"
                    .Minimum = CLng(rlist(0) / 1) - 1
                    .Maximum = CLng(rlist(1) / 1) + 1
                End With
            End With

            ' Binding triggers DataBindingComplete, which writes the header text.
            Me.oilDgv.DataSource = fullListDataTable
            SetDgvForOil(oilDgv)
            BatchOilReport(newDisValue)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BAckgroundWorkerOil_RunWorkerCompleted")
        End Try
    End Sub

    ''' <summary>
    ''' Merges the manager's four event lists into tmpList, sorts them, writes them to oilReportDgv
    ''' with a total row and to the four split grids, then shows the total mileage in the label.
    ''' </summary>
    Sub BatchOilReport(ByVal length As Integer)
        Try

            Dim totalOil As Double = 0
            Dim totalDistance As Double = 0
            Dim totalTime As Double = 0

            ' tmpList is cleared and refilled from scratch, so it matches only the rows added by
            ' this run. That match holds only because the download button cleared oilReportDgv
            ' beforehand.
            tmpList.Clear()
            For Each e1 As ClassExtendInfoReport In Me.oilReportManager.oilAddUnNormalList
                tmpList.Add(e1)
            Next
            For Each e2 As ClassExtendInfoReport In Me.oilReportManager.oilSubUnNormalList
                tmpList.Add(e2)
            Next
            For Each e3 As ClassExtendInfoReport In Me.oilReportManager.oilAddNormalList
                tmpList.Add(e3)
            Next
            For Each e4 As ClassExtendInfoReport In Me.oilReportManager.oilSubNormalList
                tmpList.Add(e4)
            Next


            ' Events are merged in the order abnormal add, abnormal drain, normal add, normal
            ' drain, and then reordered by this sort before display.
            BubbleSortExtendInfoReport(tmpList)
            AddRowsToOilReport(tmpList, EnumOilChangeType.filterZero, totalDistance, totalOil, totalTime)
            ' Resets the bar after the worker's progress and shows mileage as a whole number of
            ' kilometers.
            Me.ProgressBarDownload.Value = 0
            LabelDisplayDetails.Text = GetDisplayDetails(vno) & "，总里程(KM)：" & length

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchOilReport")
        End Try
    End Sub

    ''' <summary>
    ''' Fills one grid with one row per event. Unlike AddRowsToOilReport it adds no fuel-per-100-km
    ''' value, no colors and no total row.
    ''' </summary>
    Sub AddRowsToOilReports(ByVal dgv As DataGridView, ByVal oilList As List(Of ClassExtendInfoReport))
        Try
            Dim index As Integer = 0
            For i As Integer = 0 To oilList.Count - 1
                index = dgv.Rows.Add()
                With dgv.Rows(index)
                    .Cells("oilType").Value = oilList.Item(i).RunState.ToString()
                    .Cells("startTime").Value = oilList.Item(i).PreExtendInfo.SystemTime
                    .Cells("endTime").Value = oilList.Item(i).CurExtendInfo.SystemTime
                    .Cells("totalTime").Value = oilList.Item(i).TotalTimeStr
                    .Cells("startOil").Value = oilList.Item(i).PreExtendInfo.CurrentOilStr
                    .Cells("endOil").Value = oilList.Item(i).CurExtendInfo.CurrentOilStr
                    .Cells("totalOil").Value = oilList.Item(i).TotalOil.ToString("f2")
                    .Cells("isSteal").Value = oilList.Item(i).OilState.ToString()
                    .Cells("extend").Value = "+"

                    Dim tmpTotalDis As Single = 0
                    ' The first row uses the event's own start and end mileage. Later rows start
                    ' at the previous event's end, so the distances chain without gaps.
                    If i = 0 Then
                        .Cells("startDis").Value = oilList.Item(i).PreExtendInfo.CurrentDistanceStr
                        .Cells("endDis").Value = oilList.Item(i).CurExtendInfo.CurrentDistanceStr
                        .Cells("totalDis").Value = oilList.Item(i).TotalDistanceStr
                        tmpTotalDis = oilList.Item(i).TotalDistance
                    Else
                        .Cells("startDis").Value = oilList.Item(i - 1).CurExtendInfo.CurrentDistanceStr
                        .Cells("endDis").Value = oilList.Item(i).CurExtendInfo.CurrentDistanceStr
                        ' Raw Distance divided by 1000 gives the grid's distance scale. For
                        ' example, previous end 150000 and current end 162500 give 12.5, shown as
                        ' "12.50".
                        tmpTotalDis = (oilList.Item(i).CurExtendInfo.Distance - oilList.Item(i - 1).CurExtendInfo.Distance) / 1000
                        .Cells("totalDis").Value = tmpTotalDis.ToString("f2")
                    End If
                End With
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddRowsToOilReports")

        End Try
    End Sub


    ''' <summary>
    ''' Writes each event to oilReportDgv with fuel per 100 km and a state color, then adds a green
    ''' total row and fills the four split grids. Totals are summed as Single and copied to the
    ''' three ByRef arguments in their declared order.
    ''' </summary>
    Sub AddRowsToOilReport(ByVal oilList As List(Of ClassExtendInfoReport), ByVal eot As EnumOilChangeType, ByRef refTotalOil As Double, ByRef refTotalDistance As Double, ByRef refTotalTime As Double)
        Try
            Dim totalOil As Single = 0
            Dim totalDistance As Single = 0
            Dim totalTime As Single = 0

            Dim index As Integer = 0
            Dim oilType As String
            oilType = "加油"
            For i As Integer = 0 To oilList.Count - 1
                ' SetRowColor is given the list index i, which equals the grid row only because
                ' the grid starts empty; rows already present would shift the coloring.
                index = Me.oilReportDgv.Rows.Add()

                With Me.oilReportDgv.Rows(index)
                    .Cells("oilType").Value = oilList.Item(i).RunState.ToString()
                    .Cells("startTime").Value = oilList.Item(i).PreExtendInfo.SystemTime
                    .Cells("endTime").Value = oilList.Item(i).CurExtendInfo.SystemTime
                    .Cells("totalTime").Value = oilList.Item(i).TotalTimeStr
                    .Cells("startOil").Value = oilList.Item(i).PreExtendInfo.CurrentOilStr
                    .Cells("endOil").Value = oilList.Item(i).CurExtendInfo.CurrentOilStr
                    .Cells("totalOil").Value = oilList.Item(i).TotalOil.ToString("f2")
                    .Cells("isSteal").Value = oilList.Item(i).OilState.ToString()
                    .Cells("extend").Value = "+"

                    Dim tmpTotalDis As Single = 0
                    If i = 0 Then
                        .Cells("startDis").Value = oilList.Item(i).PreExtendInfo.CurrentDistanceStr
                        .Cells("endDis").Value = oilList.Item(i).CurExtendInfo.CurrentDistanceStr
                        .Cells("totalDis").Value = oilList.Item(i).TotalDistanceStr
                        tmpTotalDis = oilList.Item(i).TotalDistance
                    Else
                        .Cells("startDis").Value = oilList.Item(i - 1).CurExtendInfo.CurrentDistanceStr
                        .Cells("endDis").Value = oilList.Item(i).CurExtendInfo.CurrentDistanceStr
                        tmpTotalDis = (oilList.Item(i).CurExtendInfo.Distance - oilList.Item(i - 1).CurExtendInfo.Distance) / 1000
                        .Cells("totalDis").Value = tmpTotalDis.ToString("f2")
                    End If

                    ' Converting to Integer with VB rounding means a TotalDistance under 0.5
                    ' counts as zero and takes the zero branch below.
                    Dim totalDistanceInt As Integer = oilList.Item(i).TotalDistance
                    ' A refuel's consumption is measured up to the next positive refuel. Its fuel
                    ' is divided by the raw distance change between the two refuels' start points,
                    ' divided by 100000. For example, 60 over 400000 gives 60 / 4 = 15.00. With no
                    ' later refuel the value is 0.
                    If oilList.Item(i).OilState = EnumOilState.addOil And oilList.Item(i).TotalOil > 0 Then
                        Dim nextAddOil As ClassExtendInfoReport = Me.GetNextAddOil(i, oilList)
                        If (Not nextAddOil Is Nothing) Then
                            Dim tag100km As Double
                            tag100km = Math.Abs(oilList.Item(i).TotalOil / ((nextAddOil.PreExtendInfo.Distance - oilList.Item(i).PreExtendInfo.Distance) / 100000))
                            .Cells("oilPercent").Value = tag100km.ToString("f2")
                        Else
                            .Cells("oilPercent").Value = 0
                        End If
                    ElseIf totalDistanceInt = 0 Then
                        .Cells("oilPercent").Value = 0
                    Else

                        ' Other events use their own distance in hundreds. For example, TotalOil
                        ' -12 over 80 gives |-12 / 0.8| = 15.00.
                        Dim tag100km As Double
                        tag100km = Math.Abs(oilList.Item(i).TotalOil / (totalDistanceInt / 100))
                        .Cells("oilPercent").Value = tag100km.ToString("f2")
                    End If


                    ' Red marks the fast-refuel and money-lost states, and yellow marks the
                    ' bad-status, bad-derive and drain states. Other states keep the default row
                    ' style.
                    Select Case (oilList.Item(i).OilState)
                        Case EnumOilState.addOilFast
                            SetRowColor(i, Color.Red)
                        Case EnumOilState.moneyLostOil
                            SetRowColor(i, Color.Red)
                        Case EnumOilState.badOilStatus
                            SetRowColor(i, Color.Yellow)
                        Case EnumOilState.badOilDerive
                            SetRowColor(i, Color.Yellow)
                        Case EnumOilState.drainOil
                            SetRowColor(i, Color.Yellow)

                    End Select


                    totalTime += oilList.Item(i).TotalTime
                    totalDistance += oilList.Item(i).TotalDistance
                    totalOil += oilList.Item(i).TotalOil
                End With
            Next
            ' Total refuel and total consumption come only from the normal lists. The abnormal
            ' events are counted in the row totals above but not in these two figures.
            Dim totalAddOil As Double = 0
            Dim totalSubOil As Double = 0
            For Each e As ClassExtendInfoReport In Me.oilReportManager.oilAddNormalList
                totalAddOil = totalAddOil + e.TotalOil
            Next
            For Each e As ClassExtendInfoReport In Me.oilReportManager.oilSubNormalList
                totalSubOil = totalSubOil + e.TotalOil
            Next
            refTotalOil = totalOil
            refTotalDistance = totalDistance
            refTotalTime = totalTime
            ' The total row goes after all event rows, so its index equals tmpList.Count, and the
            ' CellClick check excludes it.
            index = Me.oilReportDgv.Rows.Add()
            AddRowsToTotalReportRowDgv(index, totalTime, totalDistance, totalOil, eot, oilType, totalAddOil, totalSubOil)
            SetRowColor(index, Color.Green)

            AddRowsToOilReports(Me.YDataGridViewOilAdd, Me.oilReportManager.oilAddNormalList)
            AddRowsToOilReports(Me.YDataGridViewOilSub, Me.oilReportManager.oilSubNormalList)

            AddRowsToOilReports(Me.YDataGridViewAbnormalOilAdd, Me.oilReportManager.oilAddUnNormalList)
            AddRowsToOilReports(Me.YDataGridViewAbnormalOilSub, Me.oilReportManager.oilSubUnNormalList)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddRowsToOilReport")
        End Try
    End Sub

    ''' <summary>
    ''' Scans the list after startIndex and returns the first refuel with positive fuel, or Nothing
    ''' when none follows. Because the list is sorted, this is the next refuel in display order.
    ''' </summary>
    Function GetNextAddOil(ByVal startIndex As Integer, ByVal oilList As List(Of ClassExtendInfoReport)) As ClassExtendInfoReport
        startIndex = startIndex + 1
        Do While (startIndex < oilList.Count)
            If oilList.Item(startIndex).OilState = EnumOilState.addOil And oilList.Item(startIndex).TotalOil > 0 Then
                Return oilList.Item(startIndex)
            End If
            startIndex = startIndex + 1
        Loop
        Return Nothing
    End Function


    ''' <summary>
    ''' Fills total row i. Its fuel-per-100-km cell is the average of the nonzero values in rows 0
    ''' to i-1, so it must run after all event rows are written. The eot and oilType parameters are
    ''' not read.
    ''' </summary>
    Sub AddRowsToTotalReportRowDgv(ByVal i As Integer, ByVal totalTime As Double, ByVal totalDistance As Double, ByVal totalOil As Double, ByVal eot As Integer, ByVal oilType As String, ByVal totalAddOil As Double, ByVal totalSubOil As Double)
        Try
            With Me.oilReportDgv.Rows(i)
                .Cells("oilType").Value = "总计"
                .Cells("startTime").Value = "开始时间：" & Me.UserControlDateTimePickerOilReport.StartTime
                .Cells("endTime").Value = "结束时间：" & Me.UserControlDateTimePickerOilReport.EndTime
                .Cells("totalTime").Value = "小时数：" & ConvertSecondToHourStr(CInt(totalTime))
                .Cells("totalDis").Value = "总里程：" & totalDistance.ToString("f2")

                Dim j As Integer = 0
                Dim temp As Integer = 0
                Dim dtmp100km As Double = 0
                Do While (j < i)
                    With Me.oilReportDgv.Rows(j)

                        Dim tmp100km As Double
                        ' Cells hold either a formatted string such as "15.00" or the Integer 0,
                        ' and both convert to Double here. For example, 15.00, 0 and 12.00 give
                        ' (15 + 12) / 2 = 13.50.
                        tmp100km = .Cells("oilPercent").Value
                        If tmp100km <> 0 Then
                            temp = temp + 1
                            dtmp100km = dtmp100km + tmp100km
                        End If
                    End With
                    j = j + 1
                Loop
                ' A nonzero count converts to True. When every row is 0, the average cell shows 0
                ' instead of dividing by zero.
                If (temp) Then
                    .Cells("oilPercent").Value = "平均油耗：" & (dtmp100km / (temp)).ToString("f2")
                Else
                    .Cells("oilPercent").Value = 0
                End If
                .Cells("startOil").Value = "总加油：" & totalAddOil.ToString("f1")
                ' Drain totals may be negative, so the absolute value is shown as consumption.
                .Cells("endOil").Value = "总耗油：" & System.Math.Abs(totalSubOil).ToString("f1")
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddRowsToTotalReportRowDgv")
        End Try
    End Sub

    ''' <summary>
    ''' Colors every column of row i except the extend button column.
    ''' </summary>
    Sub SetRowColor(ByVal i As Integer, ByVal co As Color)
        Try
            With Me.oilReportDgv.Rows(i)
                .Cells("oilType").Style.BackColor = co
                .Cells("startTime").Style.BackColor = co
                .Cells("endTime").Style.BackColor = co
                .Cells("totalTime").Style.BackColor = co
                .Cells("startOil").Style.BackColor = co
                .Cells("endOil").Style.BackColor = co
                .Cells("totalOil").Style.BackColor = co
                .Cells("startDis").Style.BackColor = co
                .Cells("endDis").Style.BackColor = co
                .Cells("totalDis").Style.BackColor = co
                .Cells("oilPercent").Style.BackColor = co
                .Cells("isSteal").Style.BackColor = co
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetRowColor")
        End Try
    End Sub

    ''' <summary>
    ''' Splits seconds into whole hours, minutes and seconds. For example, 3725 gives 1, 62 - 60 = 2
    ''' and 3725 - 3600 - 120 = 5, shown as 1时2分5秒.
    ''' </summary>
    Private Function ConvertSecondToHourStr(ByVal secs As Integer) As String
        Dim hour As Integer = secs \ 3600
        Dim minut As Integer = secs \ 60 - hour * 60
        Dim second As Integer = secs - (hour * 3600) - (minut * 60)
        Return String.Format("{0}时{1}分{2}秒", hour, minut, second)
    End Function

    ''' <summary>
    ''' Title text: a fixed prefix, the plate, eight spaces, then the date picker's summary of the
    ''' chosen range.
    ''' </summary>
    Function GetDisplayDetails(ByVal vehicleNo As String) As String
        Return "油耗表 车牌号：" & vehicleNo & Space(8) & UserControlDateTimePickerOilReport.ReportTotalString
    End Function

    Private Sub oilDgv_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) _
            Handles oilDgv.DataBindingComplete
        DisplayDatagridViewHeader(oilDgv)
    End Sub

    Private Sub 保存ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存ToolStripMenuItem.Click
    End Sub

    ''' <summary>
    ''' Opens a new track window on each click, docked as a document. The window gets a copy of
    ''' fullListDataTable with map-corrected coordinates and starts its playback worker on ptslist.
    ''' </summary>
    Private Sub ButtonTrAckPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles ButtonTrAckPlay.Click

        Try
            Dim form As FrmTrack = New FrmTrack
            With form
                ' A new form has no handle yet, so in practice it is always shown here.
                If Not .IsHandleCreated Then
                    .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.Document
                    .Show(FrmMain.DockPanelMain)
                End If
                .BtnTrackDownload.Enabled = False
                .btnTrackPlay.Enabled = True
                .DataGridViewTrack.Columns.Clear()
                Dim dataTable As New DataTable
                ' Coordinates are corrected on a copy, so the chart, tooltip and raw grid keep the
                ' original values.
                dataTable = fullListDataTable.Copy()
                Dim b As EnumIsGoogleMap = FrmGisClientNew.GetIsGoogleSateMap()
                For Each dt As DataRow In dataTable.Rows
                    Dim tmpLng As Double = CDbl(dt("lng"))
                    Dim tmpLat As Double = CDbl(dt("lat"))
                    ' Longitude and latitude are adjusted in place through ByRef arguments for the
                    ' current map type, then written back to the copied row.
                    NetLibrary.Mapx.ModuleMapx.CorrectLngLat(b, tmpLng, tmpLat)
                    dt("lng") = tmpLng
                    dt("lat") = tmpLat
                Next

                .DataGridViewTrack.DataSource = dataTable
                SetDgvForOil(.DataGridViewTrack)

                .Text = VInfo.VehicleNO & "轨迹回放"

                ' Progress reporting is turned on before the start, because a BackgroundWorker
                ' cannot change it while busy.
                If (Not .BackgroundWorkerBatchForOilTrack.IsBusy) Then
                    .BackgroundWorkerBatchForOilTrack.WorkerReportsProgress = True
                    .BackgroundWorkerBatchForOilTrack.RunWorkerAsync(Me.ptslist)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonTrAckPlay_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Exports the raw record grid, not the event report.
    ''' </summary>
    Private Sub 保存为EXCELToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存为EXCELToolStripMenuItem.Click
        ExportDataGridViewToExcel(Me.oilDgv, "扩展信息报表", "扩展信息报表")
    End Sub

    Private Sub 保存为文本ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存为文本ToolStripMenuItem.Click
        Dim file As String = ExportDataGridViewToTxtFile(Me.oilDgv, "扩展信息报表")
        ShowReportTxt(file, "扩展信息报表")
    End Sub

    ''' <summary>
    ''' A click on a report row's extend cell opens a modal window that lists the raw records stored
    ''' in the matching tmpList entry's Tag.
    ''' </summary>
    Private Sub oilReportDgv_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
            Handles oilReportDgv.CellClick
        Try
            Dim dgvc As DataGridViewColumn = Me.oilReportDgv.Columns(e.ColumnIndex)
            If dgvc.Name = "extend" Then
                ' Rows from tmpList.Count onward, including the total row, have no event behind
                ' them and are ignored.
                If e.RowIndex < Me.tmpList.Count Then
                    Dim sends As List(Of ClassSendMsg) = CType(Me.tmpList(e.RowIndex).Tag, List(Of ClassSendMsg))
                    Dim dtable As New DataTable
                    InitDataTable(dtable)
                    ' This overload takes the record list and a table, without the running
                    ' distance and fuel values the worker uses.
                    AddRowsToDataTable(sends, dtable, IsGoogleMap(FrmGisClientNew.GMapMain))

                    With FormShowDetailsOil
                        .DataGridView1.DataSource = dtable
                        SetDgvForOil(.DataGridView1)
                        .ShowDialog()
                    End With
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "oilReportDgv_CellClick")
        End Try
    End Sub

    Private Sub oilReportDgv_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles oilReportDgv.DataBindingComplete
        DisplayDatagridViewHeader(Me.oilReportDgv)
    End Sub

    Private Sub EXCELToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EXCELToolStripMenuItem.Click
        ExportDataGridViewToExcel(Me.oilReportDgv, "信息统计报表", "信息统计报表")
    End Sub

    Private Sub TXTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXTToolStripMenuItem.Click
        Dim file As String = ExportDataGridViewToTxtFile(Me.oilReportDgv, "信息统计报表")
        ShowReportTxt(file, "信息统计报表")
    End Sub

    ''' <summary>
    ''' Each new report row gets its header text as it is added.
    ''' </summary>
    Private Sub oilReportDgv_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) _
            Handles oilReportDgv.RowsAdded
        Try
            DisplayDatagridViewRowHeader(Me.oilReportDgv, e.RowIndex)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "oilReportDgv_RowsAdded")
        End Try
    End Sub

#Region "图表"
    ''' <summary>
    ''' Focus is needed so the chart receives the KeyDown events that scroll it.
    ''' </summary>
    Private Sub ChartReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChartReport.Click
        Me.ChartReport.Focus()
    End Sub

    ''' <summary>
    ''' Builds the hover text from the row at the hovered point's index. This works because every
    ''' series is bound to the same rows of fullListDataTable in the same order.
    ''' </summary>
    Private Sub ChartReport_GetToolTipText(ByVal sender As Object, ByVal e As System.Windows.Forms.DataVisualization.Charting.ToolTipEventArgs) Handles ChartReport.GetToolTipText
        Dim px As Integer = e.HitTestResult.PointIndex

        ' A negative index means the mouse is not over a data point.
        If px < 0 Then
            Exit Sub
        End If

        Try
            If e.HitTestResult.Series Is Nothing Then
                Exit Sub
            End If
            Dim dt As DataTable = Me.fullListDataTable
            ' The row count is checked because the table can change size when a new report is
            ' loaded.
            If dt.Rows.Count > px Then
                Dim ctime As DateTime = CType(dt.Rows.Item(px).Item("currentTime"), DateTime)
                Dim columnName As String = ""
                columnName = "ColumnOil"
                Dim ColumnOil As String = dt.Rows.Item(px).Item(columnName) & "升"
                columnName = "speed"
                Dim speed As String = dt.Rows.Item(px).Item(columnName) & "KM/H"
                columnName = "ColumnDistance"
                Dim ColumnDistance As String = dt.Rows.Item(px).Item(columnName) & "KM"

                columnName = "colIsValide"
                Dim colIsValide As String = dt.Rows.Item(px).Item(columnName)
                ' Ignition is stored as "1" for on; any other value is shown as off.
                If colIsValide = "1" Then
                    colIsValide = "是"
                Else
                    colIsValide = "否"
                End If

                ' The temperature field is shown only when the temperature series is enabled,
                ' matching how the chart was built.
                If My.Settings.appShowTempReport = True Then
                    '温度
                    columnName = "ColumnTemp"
                    Dim ColumnTemp As String = dt.Rows.Item(px).Item(columnName)
                    ' The tooltip puts each field on its own line, while the label shows the same
                    ' fields on one line.
                    e.Text = String.Format("时间:{0}油量:{1}里程:{2}速度:{3}是否点火:{4}温度：{5}", ctime.ToString & vbNewLine, ColumnOil & vbNewLine, ColumnDistance & vbNewLine, speed & vbNewLine, colIsValide & vbNewLine, ColumnTemp)
                    Me.LabelDEmo.Text = String.Format("时间:{0}油量:{1}里程:{2}速度:{3}是否点火:{4}温度：{5}", ctime.ToString, ColumnOil, ColumnDistance, speed, colIsValide, ColumnTemp)
                Else
                    e.Text = String.Format("时间:{0}油量:{1}里程:{2}速度:{3}是否点火:{4}", ctime.ToString & vbNewLine, ColumnOil & vbNewLine, ColumnDistance & vbNewLine, speed & vbNewLine, colIsValide & vbNewLine)
                    Me.LabelDEmo.Text = String.Format("时间:{0}油量:{1}里程:{2}速度:{3}是否点火:{4}", ctime.ToString, ColumnOil, ColumnDistance, speed, colIsValide)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ChartReport_GetToolTipText")
        End Try
    End Sub

    ''' <summary>
    ''' Scrolls the chart with keys: Left and Right move the time axis a large step, Page Up and
    ''' Page Down a small step, Up and Down move the value axis a small step, and Home and End a
    ''' large step.
    ''' </summary>
    Private Sub ChartReport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ChartReport.KeyDown
        Try
            ' Looking up ChartAreaOil throws before the first report is drawn; the catch logs it.
            Dim xaxis As DataVisualization.Charting.AxisScaleView = Me.ChartReport.ChartAreas("ChartAreaOil").AxisX.ScaleView
            Select Case e.KeyCode
                Case Keys.Right
                    xaxis.Scroll(DataVisualization.Charting.ScrollType.LargeIncrement)
                Case Keys.Left
                    xaxis.Scroll(DataVisualization.Charting.ScrollType.LargeDecrement)
                Case Keys.PageDown
                    xaxis.Scroll(DataVisualization.Charting.ScrollType.SmallIncrement)
                Case Keys.PageUp
                    xaxis.Scroll(DataVisualization.Charting.ScrollType.SmallDecrement)
            End Select
            xaxis = Nothing
            Dim yaxis As DataVisualization.Charting.AxisScaleView = Me.ChartReport.ChartAreas("ChartAreaOil").AxisY.ScaleView
            Select Case e.KeyCode
                Case Keys.Up
                    yaxis.Scroll(DataVisualization.Charting.ScrollType.SmallIncrement)
                Case Keys.Down
                    yaxis.Scroll(DataVisualization.Charting.ScrollType.SmallDecrement)
                Case Keys.Home
                    yaxis.Scroll(DataVisualization.Charting.ScrollType.LargeIncrement)
                Case Keys.End
                    yaxis.Scroll(DataVisualization.Charting.ScrollType.LargeDecrement)
            End Select
            yaxis = Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ChartReport_KeyDown")
        End Try
    End Sub

    ''' <summary>
    ''' The four arrow keys return False so the form does not use them to move focus, letting them
    ''' reach the chart's KeyDown handler. Other keys get the default handling.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Dim ret As Boolean
        If keyData = Keys.Left Or keyData = Keys.Right Or keyData = Keys.Up Or keyData = Keys.Down Then
            ret = False
            Exit Function
        End If
        ret = MyBase.ProcessDialogKey(keyData)
        Return ret
    End Function

    ''' <summary>
    ''' The wheel scrolls the value axis one small step up or down.
    ''' </summary>
    Private Sub ChartReport_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles ChartReport.MouseWheel
        Try
            ' The chart area exists only after a report is drawn, so the wheel does nothing before
            ' then.
            Dim chartarea As DataVisualization.Charting.ChartArea = Me.ChartReport.ChartAreas.FindByName("ChartAreaOil")
            If chartarea Is Nothing Then
                Exit Sub
            End If

            Dim yaxis As DataVisualization.Charting.AxisScaleView = Me.ChartReport.ChartAreas("ChartAreaOil").AxisY.ScaleView
            If e.Delta > 0 Then
                yaxis.Scroll(DataVisualization.Charting.ScrollType.SmallIncrement)
            Else
                yaxis.Scroll(DataVisualization.Charting.ScrollType.SmallDecrement)
            End If
            yaxis = Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ChartReport_MouseWheel")
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' The manager's totalReport event is received but not used; the totals come from its event
    ''' lists in AddRowsToOilReport.
    ''' </summary>
    Private Sub oilReportManager_totalReport(ByVal o As Object, ByVal totalReport As WindowsControlLibrary.ClassExtendInfoReport) _
            Handles oilReportManager.totalReport
    End Sub
End Class
