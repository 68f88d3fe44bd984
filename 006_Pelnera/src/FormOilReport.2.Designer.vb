<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOilReport
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormOilReport))
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend2 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ContextMenuStripOil = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存到文件ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存图形ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.打印ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelEx2 = New WindowsControlLibrary.MyControls.YPanel()
        Me.SaveFileDialogOil = New System.Windows.Forms.SaveFileDialog()
        Me.BAckgroundWorkerOil = New System.ComponentModel.BackgroundWorker()
        Me.ContextMenuStripSaveDgv = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存为EXCELToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存为文本ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存统计表ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EXCELToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TXTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ButtonDownloadOil = New WindowsControlLibrary.MyControls.YNButton()
        Me.TableLayoutPanelOilReport = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.ButtonTrAckPlay = New WindowsControlLibrary.MyControls.YNButton()
        Me.LabelDisplayDetails = New WindowsControlLibrary.MyControls.YLabel()
        Me.PanelEx3 = New WindowsControlLibrary.MyControls.YPanel()
        Me.PanelMain = New WindowsControlLibrary.MyControls.YPanel()
        Me.PanelOil = New WindowsControlLibrary.MyControls.YPanel()
        Me.YTabControl1 = New WindowsControlLibrary.MyControls.YTabControl()
        Me.TabPageChartReport = New System.Windows.Forms.TabPage()
        Me.ChartReport = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.TabPageoilDgv = New System.Windows.Forms.TabPage()
        Me.oilDgv = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.YDataGridView1 = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.TabPageoilReportDgv = New System.Windows.Forms.TabPage()
        Me.oilReportDgv = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.TabPageOilAdd = New System.Windows.Forms.TabPage()
        Me.YDataGridViewOilAdd = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.TabPageOilSub = New System.Windows.Forms.TabPage()
        Me.YDataGridViewOilSub = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.TabPageAbnormalOilSub = New System.Windows.Forms.TabPage()
        Me.YDataGridViewAbnormalOilSub = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.TabPageAbnormalOilAdd = New System.Windows.Forms.TabPage()
        Me.YDataGridViewAbnormalOilAdd = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.PanelEx1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.UserControlDateTimePickerOilReport = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.LabelDEmo = New WindowsControlLibrary.MyControls.YLabel()
        Me.ProgressBarDownload = New System.Windows.Forms.ProgressBar()
        Me.ContextMenuStripOil.SuspendLayout()
        Me.ContextMenuStripSaveDgv.SuspendLayout()
        Me.TableLayoutPanelOilReport.SuspendLayout()
        Me.PanelEx3.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.PanelOil.SuspendLayout()
        Me.YTabControl1.SuspendLayout()
        Me.TabPageChartReport.SuspendLayout()
        CType(Me.ChartReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageoilDgv.SuspendLayout()
        CType(Me.oilDgv, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YDataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageoilReportDgv.SuspendLayout()
        CType(Me.oilReportDgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageOilAdd.SuspendLayout()
        CType(Me.YDataGridViewOilAdd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageOilSub.SuspendLayout()
        CType(Me.YDataGridViewOilSub, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageAbnormalOilSub.SuspendLayout()
        CType(Me.YDataGridViewAbnormalOilSub, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageAbnormalOilAdd.SuspendLayout()
        CType(Me.YDataGridViewAbnormalOilAdd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStripOil
        '
        Me.ContextMenuStripOil.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemZoomIn, Me.ToolStripMenuItemZoomOut, Me.保存到文件ToolStripMenuItem, Me.保存图形ToolStripMenuItem, Me.打印ToolStripMenuItem})
        Me.ContextMenuStripOil.Name = "ContextMenuStripOil"
        Me.ContextMenuStripOil.Size = New System.Drawing.Size(137, 114)
        '
        'ToolStripMenuItemZoomIn
        '
        Me.ToolStripMenuItemZoomIn.Name = "ToolStripMenuItemZoomIn"
        Me.ToolStripMenuItemZoomIn.Size = New System.Drawing.Size(136, 22)
        Me.ToolStripMenuItemZoomIn.Text = "放大"
        '
        'ToolStripMenuItemZoomOut
        '
        Me.ToolStripMenuItemZoomOut.Name = "ToolStripMenuItemZoomOut"
        Me.ToolStripMenuItemZoomOut.Size = New System.Drawing.Size(136, 22)
        Me.ToolStripMenuItemZoomOut.Text = "缩小"
        '
        '保存到文件ToolStripMenuItem
        '
        Me.保存到文件ToolStripMenuItem.Name = "保存到文件ToolStripMenuItem"
        Me.保存到文件ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.保存到文件ToolStripMenuItem.Text = "保存到文件"
        '
        '保存图形ToolStripMenuItem
        '
        Me.保存图形ToolStripMenuItem.Name = "保存图形ToolStripMenuItem"
        Me.保存图形ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.保存图形ToolStripMenuItem.Text = "保存图形"
        '
        '打印ToolStripMenuItem
        '
        Me.打印ToolStripMenuItem.Name = "打印ToolStripMenuItem"
        Me.打印ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.打印ToolStripMenuItem.Text = "打印"
        '
        'PanelEx2
        '
        Me.PanelEx2.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx2.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.PanelEx2.Name = "PanelEx2"
        Me.PanelEx2.Size = New System.Drawing.Size(868, 437)
        Me.PanelEx2.TabIndex = 8
        '
        'BAckgroundWorkerOil
        '
        Me.BAckgroundWorkerOil.WorkerReportsProgress = True
        '
        'ContextMenuStripSaveDgv
        '
        Me.ContextMenuStripSaveDgv.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.保存ToolStripMenuItem, Me.保存统计表ToolStripMenuItem})
        Me.ContextMenuStripSaveDgv.Name = "ContextMenuStripSaveDgv"
        Me.ContextMenuStripSaveDgv.Size = New System.Drawing.Size(137, 48)
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.保存为EXCELToolStripMenuItem, Me.保存为文本ToolStripMenuItem})
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.保存ToolStripMenuItem.Text = "保存报表"
        '
        '保存为EXCELToolStripMenuItem
        '
        Me.保存为EXCELToolStripMenuItem.Name = "保存为EXCELToolStripMenuItem"
        Me.保存为EXCELToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.保存为EXCELToolStripMenuItem.Text = "保存为EXCEL"
        '
        '保存为文本ToolStripMenuItem
        '
        Me.保存为文本ToolStripMenuItem.Name = "保存为文本ToolStripMenuItem"
        Me.保存为文本ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.保存为文本ToolStripMenuItem.Text = "保存为文本"
        '
        '保存统计表ToolStripMenuItem
        '
        Me.保存统计表ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EXCELToolStripMenuItem, Me.TXTToolStripMenuItem})
        Me.保存统计表ToolStripMenuItem.Name = "保存统计表ToolStripMenuItem"
        Me.保存统计表ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.保存统计表ToolStripMenuItem.Text = "保存统计表"
        '
        'EXCELToolStripMenuItem
        '
        Me.EXCELToolStripMenuItem.Name = "EXCELToolStripMenuItem"
        Me.EXCELToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.EXCELToolStripMenuItem.Text = "EXCEL"
        '
        'TXTToolStripMenuItem
        '
        Me.TXTToolStripMenuItem.Name = "TXTToolStripMenuItem"
        Me.TXTToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.TXTToolStripMenuItem.Text = "TXT"
        '
        'ButtonDownloadOil
        '
        Me.ButtonDownloadOil.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDownloadOil.BackColor = System.Drawing.Color.Transparent
        Me.ButtonDownloadOil.BackgroundImage = CType(resources.GetObject("ButtonDownloadOil.BackgroundImage"), System.Drawing.Image)
        Me.ButtonDownloadOil.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonDownloadOil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonDownloadOil.FlatAppearance.BorderSize = 0
        Me.ButtonDownloadOil.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonDownloadOil.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonDownloadOil.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDownloadOil.ForeColor = System.Drawing.Color.Black
        Me.ButtonDownloadOil.Location = New System.Drawing.Point(0, 0)
        Me.ButtonDownloadOil.Name = "ButtonDownloadOil"
        Me.ButtonDownloadOil.Size = New System.Drawing.Size(60, 23)
        Me.ButtonDownloadOil.TabIndex = 4
        Me.ButtonDownloadOil.Text = "下载"
        Me.ButtonDownloadOil.UseVisualStyleBackColor = False
        '
        'TableLayoutPanelOilReport
        '
        Me.TableLayoutPanelOilReport.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelOilReport.ColumnCount = 4
        Me.TableLayoutPanelOilReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 458.0!))
        Me.TableLayoutPanelOilReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.TableLayoutPanelOilReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.TableLayoutPanelOilReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelOilReport.Controls.Add(Me.ButtonTrAckPlay, 2, 0)
        Me.TableLayoutPanelOilReport.Controls.Add(Me.LabelDisplayDetails, 0, 1)
        Me.TableLayoutPanelOilReport.Controls.Add(Me.PanelEx3, 1, 0)
        Me.TableLayoutPanelOilReport.Controls.Add(Me.PanelMain, 0, 2)
        Me.TableLayoutPanelOilReport.Controls.Add(Me.PanelEx1, 0, 0)
        Me.TableLayoutPanelOilReport.Controls.Add(Me.LabelDEmo, 0, 3)
        Me.TableLayoutPanelOilReport.Controls.Add(Me.ProgressBarDownload, 3, 0)
        Me.TableLayoutPanelOilReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelOilReport.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelOilReport.Name = "TableLayoutPanelOilReport"
        Me.TableLayoutPanelOilReport.RowCount = 4
        Me.TableLayoutPanelOilReport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanelOilReport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanelOilReport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelOilReport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanelOilReport.Size = New System.Drawing.Size(868, 437)
        Me.TableLayoutPanelOilReport.TabIndex = 0
        '
        'ButtonTrAckPlay
        '
        Me.ButtonTrAckPlay.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonTrAckPlay.BackColor = System.Drawing.Color.Transparent
        Me.ButtonTrAckPlay.BackgroundImage = CType(resources.GetObject("ButtonTrAckPlay.BackgroundImage"), System.Drawing.Image)
        Me.ButtonTrAckPlay.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonTrAckPlay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonTrAckPlay.FlatAppearance.BorderSize = 0
        Me.ButtonTrAckPlay.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonTrAckPlay.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonTrAckPlay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonTrAckPlay.ForeColor = System.Drawing.Color.Black
        Me.ButtonTrAckPlay.Location = New System.Drawing.Point(525, 3)
        Me.ButtonTrAckPlay.Name = "ButtonTrAckPlay"
        Me.ButtonTrAckPlay.Size = New System.Drawing.Size(58, 21)
        Me.ButtonTrAckPlay.TabIndex = 2
        Me.ButtonTrAckPlay.Text = "回放历史"
        Me.ButtonTrAckPlay.UseVisualStyleBackColor = False
        '
        'LabelDisplayDetails
        '
        Me.LabelDisplayDetails.AutoEllipsis = True
        Me.LabelDisplayDetails.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelOilReport.SetColumnSpan(Me.LabelDisplayDetails, 4)
        Me.LabelDisplayDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelDisplayDetails.Location = New System.Drawing.Point(2, 27)
        Me.LabelDisplayDetails.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelDisplayDetails.Name = "LabelDisplayDetails"
        Me.LabelDisplayDetails.Size = New System.Drawing.Size(864, 15)
        Me.LabelDisplayDetails.TabIndex = 0
        Me.LabelDisplayDetails.Text = "LabelX1"
        '
        'PanelEx3
        '
        Me.PanelEx3.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx3.Controls.Add(Me.ButtonDownloadOil)
        Me.PanelEx3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx3.Location = New System.Drawing.Point(460, 2)
        Me.PanelEx3.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelEx3.Name = "PanelEx3"
        Me.PanelEx3.Size = New System.Drawing.Size(60, 23)
        Me.PanelEx3.TabIndex = 1
        '
        'PanelMain
        '
        Me.PanelMain.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelOilReport.SetColumnSpan(Me.PanelMain, 4)
        Me.PanelMain.Controls.Add(Me.PanelOil)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMain.Location = New System.Drawing.Point(3, 45)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(862, 369)
        Me.PanelMain.TabIndex = 2
        '
        'PanelOil
        '
        Me.PanelOil.BackColor = System.Drawing.Color.Transparent
        Me.PanelOil.Controls.Add(Me.YTabControl1)
        Me.PanelOil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelOil.Location = New System.Drawing.Point(0, 0)
        Me.PanelOil.Name = "PanelOil"
        Me.PanelOil.Size = New System.Drawing.Size(862, 369)
        Me.PanelOil.TabIndex = 3
        '
        'YTabControl1
        '
        Me.YTabControl1.Controls.Add(Me.TabPageChartReport)
        Me.YTabControl1.Controls.Add(Me.TabPageoilDgv)
        Me.YTabControl1.Controls.Add(Me.TabPageoilReportDgv)
        Me.YTabControl1.Controls.Add(Me.TabPageOilAdd)
        Me.YTabControl1.Controls.Add(Me.TabPageOilSub)
        Me.YTabControl1.Controls.Add(Me.TabPageAbnormalOilSub)
        Me.YTabControl1.Controls.Add(Me.TabPageAbnormalOilAdd)
        Me.YTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YTabControl1.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.YTabControl1.ForeColor = System.Drawing.Color.Black
        Me.YTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.YTabControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.YTabControl1.Multiline = True
        Me.YTabControl1.Name = "YTabControl1"
        Me.YTabControl1.SelectedIndex = 0
        Me.YTabControl1.Size = New System.Drawing.Size(862, 369)
        Me.YTabControl1.TabIndex = 1
        '
        'TabPageChartReport
        '
        Me.TabPageChartReport.Controls.Add(Me.ChartReport)
        Me.TabPageChartReport.Location = New System.Drawing.Point(1, 19)
        Me.TabPageChartReport.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageChartReport.Name = "TabPageChartReport"
        Me.TabPageChartReport.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageChartReport.Size = New System.Drawing.Size(860, 349)
        Me.TabPageChartReport.TabIndex = 0
        Me.TabPageChartReport.Text = "图表"
        Me.TabPageChartReport.UseVisualStyleBackColor = True
        '
        'ChartReport
        '
        Me.ChartReport.AntiAliasing = System.Windows.Forms.DataVisualization.Charting.AntiAliasingStyles.None
        Me.ChartReport.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ChartReport.BackGradientStyle = System.Windows.Forms.DataVisualization.Charting.GradientStyle.DiagonalRight
        Me.ChartReport.BorderSkin.BorderColor = System.Drawing.Color.Transparent
        ChartArea2.AxisX.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea2.AxisX.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.DashDot
        ChartArea2.Name = "ChartArea1"
        Me.ChartReport.ChartAreas.Add(ChartArea2)
        Me.ChartReport.ContextMenuStrip = Me.ContextMenuStripOil
        Me.ChartReport.Dock = System.Windows.Forms.DockStyle.Fill
        Legend2.Name = "Legend1"
        Me.ChartReport.Legends.Add(Legend2)
        Me.ChartReport.Location = New System.Drawing.Point(2, 2)
        Me.ChartReport.Name = "ChartReport"
        Series2.ChartArea = "ChartArea1"
        Series2.Legend = "Legend1"
        Series2.Name = "Series1"
        Me.ChartReport.Series.Add(Series2)
        Me.ChartReport.Size = New System.Drawing.Size(856, 345)
        Me.ChartReport.TabIndex = 0
        Me.ChartReport.Text = "Chart1"
        '
        'TabPageoilDgv
        '
        Me.TabPageoilDgv.Controls.Add(Me.oilDgv)
        Me.TabPageoilDgv.Controls.Add(Me.YDataGridView1)
        Me.TabPageoilDgv.Location = New System.Drawing.Point(1, 19)
        Me.TabPageoilDgv.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageoilDgv.Name = "TabPageoilDgv"
        Me.TabPageoilDgv.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageoilDgv.Size = New System.Drawing.Size(860, 349)
        Me.TabPageoilDgv.TabIndex = 1
        Me.TabPageoilDgv.Text = "油耗报表"
        Me.TabPageoilDgv.UseVisualStyleBackColor = True
        '
        'oilDgv
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.oilDgv.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.oilDgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.oilDgv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.oilDgv.EnableHeadersVisualStyles = False
        Me.oilDgv.Location = New System.Drawing.Point(2, 2)
        Me.oilDgv.Margin = New System.Windows.Forms.Padding(2)
        Me.oilDgv.Name = "oilDgv"
        Me.oilDgv.RowTemplate.Height = 27
        Me.oilDgv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.oilDgv.Size = New System.Drawing.Size(856, 345)
        Me.oilDgv.TabIndex = 1
        '
        'YDataGridView1
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.YDataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.YDataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.YDataGridView1.EnableHeadersVisualStyles = False
        Me.YDataGridView1.Location = New System.Drawing.Point(-18, -119)
        Me.YDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.YDataGridView1.Name = "YDataGridView1"
        Me.YDataGridView1.RowTemplate.Height = 27
        Me.YDataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridView1.Size = New System.Drawing.Size(180, 120)
        Me.YDataGridView1.TabIndex = 0
        '
        'TabPageoilReportDgv
        '
        Me.TabPageoilReportDgv.Controls.Add(Me.oilReportDgv)
        Me.TabPageoilReportDgv.Location = New System.Drawing.Point(1, 19)
        Me.TabPageoilReportDgv.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageoilReportDgv.Name = "TabPageoilReportDgv"
        Me.TabPageoilReportDgv.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageoilReportDgv.Size = New System.Drawing.Size(860, 349)
        Me.TabPageoilReportDgv.TabIndex = 2
        Me.TabPageoilReportDgv.Text = "统计报表"
        Me.TabPageoilReportDgv.UseVisualStyleBackColor = True
        '
        'oilReportDgv
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.oilReportDgv.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.oilReportDgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.oilReportDgv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.oilReportDgv.EnableHeadersVisualStyles = False
        Me.oilReportDgv.Location = New System.Drawing.Point(2, 2)
        Me.oilReportDgv.Margin = New System.Windows.Forms.Padding(2)
        Me.oilReportDgv.Name = "oilReportDgv"
        Me.oilReportDgv.RowTemplate.Height = 27
        Me.oilReportDgv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.oilReportDgv.Size = New System.Drawing.Size(856, 345)
        Me.oilReportDgv.TabIndex = 0
        '
        'TabPageOilAdd
        '
        Me.TabPageOilAdd.Controls.Add(Me.YDataGridViewOilAdd)
        Me.TabPageOilAdd.Location = New System.Drawing.Point(1, 19)
        Me.TabPageOilAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageOilAdd.Name = "TabPageOilAdd"
        Me.TabPageOilAdd.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageOilAdd.Size = New System.Drawing.Size(860, 349)
        Me.TabPageOilAdd.TabIndex = 3
        Me.TabPageOilAdd.Text = "加油表"
        Me.TabPageOilAdd.UseVisualStyleBackColor = True
        '
        'YDataGridViewOilAdd
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.YDataGridViewOilAdd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.YDataGridViewOilAdd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.YDataGridViewOilAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YDataGridViewOilAdd.EnableHeadersVisualStyles = False
        Me.YDataGridViewOilAdd.Location = New System.Drawing.Point(2, 2)
        Me.YDataGridViewOilAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.YDataGridViewOilAdd.Name = "YDataGridViewOilAdd"
        Me.YDataGridViewOilAdd.RowTemplate.Height = 27
        Me.YDataGridViewOilAdd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridViewOilAdd.Size = New System.Drawing.Size(856, 345)
        Me.YDataGridViewOilAdd.TabIndex = 0
        '
        'TabPageOilSub
        '
        Me.TabPageOilSub.Controls.Add(Me.YDataGridViewOilSub)
        Me.TabPageOilSub.Location = New System.Drawing.Point(1, 19)
        Me.TabPageOilSub.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageOilSub.Name = "TabPageOilSub"
        Me.TabPageOilSub.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageOilSub.Size = New System.Drawing.Size(860, 349)
        Me.TabPageOilSub.TabIndex = 4
        Me.TabPageOilSub.Text = "耗油"
        Me.TabPageOilSub.UseVisualStyleBackColor = True
        '
        'YDataGridViewOilSub
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.YDataGridViewOilSub.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.YDataGridViewOilSub.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.YDataGridViewOilSub.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YDataGridViewOilSub.EnableHeadersVisualStyles = False
        Me.YDataGridViewOilSub.Location = New System.Drawing.Point(2, 2)
        Me.YDataGridViewOilSub.Margin = New System.Windows.Forms.Padding(2)
        Me.YDataGridViewOilSub.Name = "YDataGridViewOilSub"
        Me.YDataGridViewOilSub.RowTemplate.Height = 27
        Me.YDataGridViewOilSub.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridViewOilSub.Size = New System.Drawing.Size(856, 345)
        Me.YDataGridViewOilSub.TabIndex = 0
        '
        'TabPageAbnormalOilSub
        '
        Me.TabPageAbnormalOilSub.Controls.Add(Me.YDataGridViewAbnormalOilSub)
        Me.TabPageAbnormalOilSub.Location = New System.Drawing.Point(1, 19)
        Me.TabPageAbnormalOilSub.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageAbnormalOilSub.Name = "TabPageAbnormalOilSub"
        Me.TabPageAbnormalOilSub.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageAbnormalOilSub.Size = New System.Drawing.Size(860, 349)
        Me.TabPageAbnormalOilSub.TabIndex = 5
        Me.TabPageAbnormalOilSub.Text = "异常耗油"
        Me.TabPageAbnormalOilSub.UseVisualStyleBackColor = True
        '
        'YDataGridViewAbnormalOilSub
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.YDataGridViewAbnormalOilSub.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.YDataGridViewAbnormalOilSub.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.YDataGridViewAbnormalOilSub.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YDataGridViewAbnormalOilSub.EnableHeadersVisualStyles = False
        Me.YDataGridViewAbnormalOilSub.Location = New System.Drawing.Point(2, 2)
        Me.YDataGridViewAbnormalOilSub.Margin = New System.Windows.Forms.Padding(2)
        Me.YDataGridViewAbnormalOilSub.Name = "YDataGridViewAbnormalOilSub"
        Me.YDataGridViewAbnormalOilSub.RowTemplate.Height = 27
        Me.YDataGridViewAbnormalOilSub.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridViewAbnormalOilSub.Size = New System.Drawing.Size(856, 345)
        Me.YDataGridViewAbnormalOilSub.TabIndex = 0
        '
        'TabPageAbnormalOilAdd
        '
        Me.TabPageAbnormalOilAdd.Controls.Add(Me.YDataGridViewAbnormalOilAdd)
        Me.TabPageAbnormalOilAdd.Location = New System.Drawing.Point(1, 19)
        Me.TabPageAbnormalOilAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageAbnormalOilAdd.Name = "TabPageAbnormalOilAdd"
        Me.TabPageAbnormalOilAdd.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageAbnormalOilAdd.Size = New System.Drawing.Size(860, 349)
        Me.TabPageAbnormalOilAdd.TabIndex = 6
        Me.TabPageAbnormalOilAdd.Text = "异常加油"
        Me.TabPageAbnormalOilAdd.UseVisualStyleBackColor = True
        '
        'YDataGridViewAbnormalOilAdd
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.YDataGridViewAbnormalOilAdd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.YDataGridViewAbnormalOilAdd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.YDataGridViewAbnormalOilAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YDataGridViewAbnormalOilAdd.EnableHeadersVisualStyles = False
        Me.YDataGridViewAbnormalOilAdd.Location = New System.Drawing.Point(2, 2)
        Me.YDataGridViewAbnormalOilAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.YDataGridViewAbnormalOilAdd.Name = "YDataGridViewAbnormalOilAdd"
        Me.YDataGridViewAbnormalOilAdd.RowTemplate.Height = 27
        Me.YDataGridViewAbnormalOilAdd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridViewAbnormalOilAdd.Size = New System.Drawing.Size(856, 345)
        Me.YDataGridViewAbnormalOilAdd.TabIndex = 0
        '
        'PanelEx1
        '
        Me.PanelEx1.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx1.Controls.Add(Me.UserControlDateTimePickerOilReport)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(2, 2)
        Me.PanelEx1.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(454, 23)
        Me.PanelEx1.TabIndex = 7
        '
        'UserControlDateTimePickerOilReport
        '
        Me.UserControlDateTimePickerOilReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlDateTimePickerOilReport.EndTime = New Date(2018, 12, 19, 23, 59, 59, 0)
        Me.UserControlDateTimePickerOilReport.EndTimeString = "到2018年12月19日23时59分结束"
        Me.UserControlDateTimePickerOilReport.Location = New System.Drawing.Point(0, 0)
        Me.UserControlDateTimePickerOilReport.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerOilReport.Name = "UserControlDateTimePickerOilReport"
        Me.UserControlDateTimePickerOilReport.ReportTotalString = "报表时间为：2018年12月19日，报表数据从2018年12月19日00时00分开始到2018年12月19日23时5" &
    "9分结束"
        Me.UserControlDateTimePickerOilReport.Size = New System.Drawing.Size(454, 23)
        Me.UserControlDateTimePickerOilReport.StartTime = New Date(2018, 12, 19, 0, 0, 1, 0)
        Me.UserControlDateTimePickerOilReport.StartTimeString = "从2018年12月19日00时00分开始"
        Me.UserControlDateTimePickerOilReport.TabIndex = 7
        '
        'LabelDEmo
        '
        Me.LabelDEmo.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelOilReport.SetColumnSpan(Me.LabelDEmo, 2)
        Me.LabelDEmo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelDEmo.Location = New System.Drawing.Point(2, 417)
        Me.LabelDEmo.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelDEmo.Name = "LabelDEmo"
        Me.LabelDEmo.Size = New System.Drawing.Size(518, 20)
        Me.LabelDEmo.TabIndex = 10
        Me.LabelDEmo.Text = "详细信息显示"
        '
        'ProgressBarDownload
        '
        Me.ProgressBarDownload.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgressBarDownload.Location = New System.Drawing.Point(588, 2)
        Me.ProgressBarDownload.Margin = New System.Windows.Forms.Padding(2)
        Me.ProgressBarDownload.Name = "ProgressBarDownload"
        Me.ProgressBarDownload.Size = New System.Drawing.Size(278, 23)
        Me.ProgressBarDownload.TabIndex = 9
        Me.ProgressBarDownload.Text = "ProgressBarX1"
        '
        'FormOilReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(868, 437)
        Me.Controls.Add(Me.PanelEx2)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = My.Resources.gpsico
        Me.KeyPreview = True
        Me.Name = "FormOilReport"
        Me.TabText = "精确统计报表"
        Me.Text = "精确统计报表"
        Me.ContextMenuStripOil.ResumeLayout(False)
        Me.ContextMenuStripSaveDgv.ResumeLayout(False)
        Me.TableLayoutPanelOilReport.ResumeLayout(False)
        Me.PanelEx3.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.PanelOil.ResumeLayout(False)
        Me.YTabControl1.ResumeLayout(False)
        Me.TabPageChartReport.ResumeLayout(False)
        CType(Me.ChartReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageoilDgv.ResumeLayout(False)
        CType(Me.oilDgv, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YDataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageoilReportDgv.ResumeLayout(False)
        CType(Me.oilReportDgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageOilAdd.ResumeLayout(False)
        CType(Me.YDataGridViewOilAdd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageOilSub.ResumeLayout(False)
        CType(Me.YDataGridViewOilSub, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageAbnormalOilSub.ResumeLayout(False)
        CType(Me.YDataGridViewAbnormalOilSub, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageAbnormalOilAdd.ResumeLayout(False)
        CType(Me.YDataGridViewAbnormalOilAdd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelEx1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
