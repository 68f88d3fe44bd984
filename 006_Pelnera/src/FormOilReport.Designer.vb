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

    'Windows 窗体设计器所必须的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormOilReport))
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.ContextMenuStripOil = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存到文件ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存图形ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.打印ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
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
        Me.TableLayoutPanelOilReport.SuspendLayout()
        Me.PanelEx3.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.PanelOil.SuspendLayout()
        Me.YTabControl1.SuspendLayout()
        Me.TabPageChartReport.SuspendLayout()
        CType(Me.ChartReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripOil.SuspendLayout()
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
        Me.PanelEx2.SuspendLayout()
        Me.ContextMenuStripSaveDgv.SuspendLayout()
        Me.SuspendLayout()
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
        Me.ButtonDownloadOil.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonDownloadOil.Name = "ButtonDownloadOil"
        Me.ButtonDownloadOil.Size = New System.Drawing.Size(79, 28)
        Me.ButtonDownloadOil.TabIndex = 4
        Me.ButtonDownloadOil.Text = "下载"
        Me.ButtonDownloadOil.UseVisualStyleBackColor = False
        '
        'TableLayoutPanelOilReport
        '
        Me.TableLayoutPanelOilReport.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelOilReport.ColumnCount = 4
        Me.TableLayoutPanelOilReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 610.0!))
        Me.TableLayoutPanelOilReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.TableLayoutPanelOilReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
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
        Me.TableLayoutPanelOilReport.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanelOilReport.Name = "TableLayoutPanelOilReport"
        Me.TableLayoutPanelOilReport.RowCount = 4
        Me.TableLayoutPanelOilReport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelOilReport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanelOilReport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelOilReport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanelOilReport.Size = New System.Drawing.Size(1158, 546)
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
        Me.ButtonTrAckPlay.Location = New System.Drawing.Point(699, 4)
        Me.ButtonTrAckPlay.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonTrAckPlay.Name = "ButtonTrAckPlay"
        Me.ButtonTrAckPlay.Size = New System.Drawing.Size(77, 26)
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
        Me.LabelDisplayDetails.Location = New System.Drawing.Point(3, 34)
        Me.LabelDisplayDetails.Name = "LabelDisplayDetails"
        Me.LabelDisplayDetails.Size = New System.Drawing.Size(1152, 19)
        Me.LabelDisplayDetails.TabIndex = 0
        Me.LabelDisplayDetails.Text = "LabelX1"
        '
        'PanelEx3
        '
        Me.PanelEx3.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx3.Controls.Add(Me.ButtonDownloadOil)
        Me.PanelEx3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx3.Location = New System.Drawing.Point(613, 3)
        Me.PanelEx3.Name = "PanelEx3"
        Me.PanelEx3.Size = New System.Drawing.Size(79, 28)
        Me.PanelEx3.TabIndex = 1
        '
        'PanelMain
        '
        Me.PanelMain.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelOilReport.SetColumnSpan(Me.PanelMain, 4)
        Me.PanelMain.Controls.Add(Me.PanelOil)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMain.Location = New System.Drawing.Point(4, 57)
        Me.PanelMain.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(1150, 460)
        Me.PanelMain.TabIndex = 2
        '
        'PanelOil
        '
        Me.PanelOil.BackColor = System.Drawing.Color.Transparent
        Me.PanelOil.Controls.Add(Me.YTabControl1)
        Me.PanelOil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelOil.Location = New System.Drawing.Point(0, 0)
        Me.PanelOil.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelOil.Name = "PanelOil"
        Me.PanelOil.Size = New System.Drawing.Size(1150, 460)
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
        Me.YTabControl1.Multiline = True
        Me.YTabControl1.Name = "YTabControl1"
        Me.YTabControl1.SelectedIndex = 0
        Me.YTabControl1.Size = New System.Drawing.Size(1150, 460)
        Me.YTabControl1.TabIndex = 1
        '
        'TabPageChartReport
        '
        Me.TabPageChartReport.Controls.Add(Me.ChartReport)
        Me.TabPageChartReport.Location = New System.Drawing.Point(1, 22)
        Me.TabPageChartReport.Name = "TabPageChartReport"
        Me.TabPageChartReport.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageChartReport.Size = New System.Drawing.Size(1148, 437)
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
        ChartArea1.AxisX.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea1.AxisX.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.DashDot
        ChartArea1.Name = "ChartArea1"
        Me.ChartReport.ChartAreas.Add(ChartArea1)
        Me.ChartReport.ContextMenuStrip = Me.ContextMenuStripOil
        Me.ChartReport.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.Name = "Legend1"
        Me.ChartReport.Legends.Add(Legend1)
        Me.ChartReport.Location = New System.Drawing.Point(3, 3)
        Me.ChartReport.Margin = New System.Windows.Forms.Padding(4)
        Me.ChartReport.Name = "ChartReport"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.ChartReport.Series.Add(Series1)
        Me.ChartReport.Size = New System.Drawing.Size(1142, 431)
        Me.ChartReport.TabIndex = 0
        Me.ChartReport.Text = "Chart1"
        '
        'ContextMenuStripOil
        '
        Me.ContextMenuStripOil.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemZoomIn, Me.ToolStripMenuItemZoomOut, Me.保存到文件ToolStripMenuItem, Me.保存图形ToolStripMenuItem, Me.打印ToolStripMenuItem})
        Me.ContextMenuStripOil.Name = "ContextMenuStripOil"
        Me.ContextMenuStripOil.Size = New System.Drawing.Size(150, 114)
        '
        'ToolStripMenuItemZoomIn
        '
        Me.ToolStripMenuItemZoomIn.Name = "ToolStripMenuItemZoomIn"
        Me.ToolStripMenuItemZoomIn.Size = New System.Drawing.Size(149, 22)
        Me.ToolStripMenuItemZoomIn.Text = "放大"
        '
        'ToolStripMenuItemZoomOut
        '
        Me.ToolStripMenuItemZoomOut.Name = "ToolStripMenuItemZoomOut"
        Me.ToolStripMenuItemZoomOut.Size = New System.Drawing.Size(149, 22)
        Me.ToolStripMenuItemZoomOut.Text = "缩小"
        '
        '保存到文件ToolStripMenuItem
        '
        Me.保存到文件ToolStripMenuItem.Name = "保存到文件ToolStripMenuItem"
        Me.保存到文件ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.保存到文件ToolStripMenuItem.Text = "保存到文件"
        '
        '保存图形ToolStripMenuItem
        '
        Me.保存图形ToolStripMenuItem.Name = "保存图形ToolStripMenuItem"
        Me.保存图形ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.保存图形ToolStripMenuItem.Text = "保存图形"
        '
        '打印ToolStripMenuItem
        '
        Me.打印ToolStripMenuItem.Name = "打印ToolStripMenuItem"
        Me.打印ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.打印ToolStripMenuItem.Text = "打印"
        '
        'TabPageoilDgv
        '
        Me.TabPageoilDgv.Controls.Add(Me.oilDgv)
        Me.TabPageoilDgv.Controls.Add(Me.YDataGridView1)
        Me.TabPageoilDgv.Location = New System.Drawing.Point(1, 22)
        Me.TabPageoilDgv.Name = "TabPageoilDgv"
        Me.TabPageoilDgv.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageoilDgv.Size = New System.Drawing.Size(1148, 437)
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
        Me.oilDgv.Location = New System.Drawing.Point(3, 3)
        Me.oilDgv.Name = "oilDgv"
        Me.oilDgv.RowTemplate.Height = 27
        Me.oilDgv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.oilDgv.Size = New System.Drawing.Size(1142, 431)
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
        Me.YDataGridView1.Location = New System.Drawing.Point(-24, -149)
        Me.YDataGridView1.Name = "YDataGridView1"
        Me.YDataGridView1.RowTemplate.Height = 27
        Me.YDataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridView1.Size = New System.Drawing.Size(240, 150)
        Me.YDataGridView1.TabIndex = 0
        '
        'TabPageoilReportDgv
        '
        Me.TabPageoilReportDgv.Controls.Add(Me.oilReportDgv)
        Me.TabPageoilReportDgv.Location = New System.Drawing.Point(1, 22)
        Me.TabPageoilReportDgv.Name = "TabPageoilReportDgv"
        Me.TabPageoilReportDgv.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageoilReportDgv.Size = New System.Drawing.Size(1148, 437)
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
        Me.oilReportDgv.Location = New System.Drawing.Point(3, 3)
        Me.oilReportDgv.Name = "oilReportDgv"
        Me.oilReportDgv.RowTemplate.Height = 27
        Me.oilReportDgv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.oilReportDgv.Size = New System.Drawing.Size(1142, 431)
        Me.oilReportDgv.TabIndex = 0
        '
        'TabPageOilAdd
        '
        Me.TabPageOilAdd.Controls.Add(Me.YDataGridViewOilAdd)
        Me.TabPageOilAdd.Location = New System.Drawing.Point(1, 22)
        Me.TabPageOilAdd.Name = "TabPageOilAdd"
        Me.TabPageOilAdd.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageOilAdd.Size = New System.Drawing.Size(1148, 437)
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
        Me.YDataGridViewOilAdd.Location = New System.Drawing.Point(3, 3)
        Me.YDataGridViewOilAdd.Name = "YDataGridViewOilAdd"
        Me.YDataGridViewOilAdd.RowTemplate.Height = 27
        Me.YDataGridViewOilAdd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridViewOilAdd.Size = New System.Drawing.Size(1142, 431)
        Me.YDataGridViewOilAdd.TabIndex = 0
        '
        'TabPageOilSub
        '
        Me.TabPageOilSub.Controls.Add(Me.YDataGridViewOilSub)
        Me.TabPageOilSub.Location = New System.Drawing.Point(1, 22)
        Me.TabPageOilSub.Name = "TabPageOilSub"
        Me.TabPageOilSub.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageOilSub.Size = New System.Drawing.Size(1148, 437)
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
        Me.YDataGridViewOilSub.Location = New System.Drawing.Point(3, 3)
        Me.YDataGridViewOilSub.Name = "YDataGridViewOilSub"
        Me.YDataGridViewOilSub.RowTemplate.Height = 27
        Me.YDataGridViewOilSub.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridViewOilSub.Size = New System.Drawing.Size(1142, 431)
        Me.YDataGridViewOilSub.TabIndex = 0
        '
        'TabPageAbnormalOilSub
        '
        Me.TabPageAbnormalOilSub.Controls.Add(Me.YDataGridViewAbnormalOilSub)
        Me.TabPageAbnormalOilSub.Location = New System.Drawing.Point(1, 22)
        Me.TabPageAbnormalOilSub.Name = "TabPageAbnormalOilSub"
        Me.TabPageAbnormalOilSub.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageAbnormalOilSub.Size = New System.Drawing.Size(1148, 437)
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
        Me.YDataGridViewAbnormalOilSub.Location = New System.Drawing.Point(3, 3)
        Me.YDataGridViewAbnormalOilSub.Name = "YDataGridViewAbnormalOilSub"
        Me.YDataGridViewAbnormalOilSub.RowTemplate.Height = 27
        Me.YDataGridViewAbnormalOilSub.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridViewAbnormalOilSub.Size = New System.Drawing.Size(1142, 431)
        Me.YDataGridViewAbnormalOilSub.TabIndex = 0
        '
        'TabPageAbnormalOilAdd
        '
        Me.TabPageAbnormalOilAdd.Controls.Add(Me.YDataGridViewAbnormalOilAdd)
        Me.TabPageAbnormalOilAdd.Location = New System.Drawing.Point(1, 22)
        Me.TabPageAbnormalOilAdd.Name = "TabPageAbnormalOilAdd"
        Me.TabPageAbnormalOilAdd.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageAbnormalOilAdd.Size = New System.Drawing.Size(1148, 437)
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
        Me.YDataGridViewAbnormalOilAdd.Location = New System.Drawing.Point(3, 3)
        Me.YDataGridViewAbnormalOilAdd.Name = "YDataGridViewAbnormalOilAdd"
        Me.YDataGridViewAbnormalOilAdd.RowTemplate.Height = 27
        Me.YDataGridViewAbnormalOilAdd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridViewAbnormalOilAdd.Size = New System.Drawing.Size(1142, 431)
        Me.YDataGridViewAbnormalOilAdd.TabIndex = 0
        '
        'PanelEx1
        '
        Me.PanelEx1.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx1.Controls.Add(Me.UserControlDateTimePickerOilReport)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(3, 3)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(604, 28)
        Me.PanelEx1.TabIndex = 7
        '
        'UserControlDateTimePickerOilReport
        '
        Me.UserControlDateTimePickerOilReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlDateTimePickerOilReport.EndTime = New Date(2015, 5, 14, 23, 59, 59, 0)
        Me.UserControlDateTimePickerOilReport.EndTimeString = "到2015年05月14日23时59分结束"
        Me.UserControlDateTimePickerOilReport.Location = New System.Drawing.Point(0, 0)
        Me.UserControlDateTimePickerOilReport.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerOilReport.Name = "UserControlDateTimePickerOilReport"
        Me.UserControlDateTimePickerOilReport.ReportTotalString = "报表时间为：2015年05月14日，报表数据从2015年05月14日00时00分开始到2015年05月14日23时59" & _
    "分结束"
        Me.UserControlDateTimePickerOilReport.Size = New System.Drawing.Size(604, 28)
        Me.UserControlDateTimePickerOilReport.StartTime = New Date(2015, 5, 14, 0, 0, 1, 0)
        Me.UserControlDateTimePickerOilReport.StartTimeString = "从2015年05月14日00时00分开始"
        Me.UserControlDateTimePickerOilReport.TabIndex = 7
        '
        'LabelDEmo
        '
        Me.LabelDEmo.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelOilReport.SetColumnSpan(Me.LabelDEmo, 2)
        Me.LabelDEmo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelDEmo.Location = New System.Drawing.Point(3, 521)
        Me.LabelDEmo.Name = "LabelDEmo"
        Me.LabelDEmo.Size = New System.Drawing.Size(689, 25)
        Me.LabelDEmo.TabIndex = 10
        Me.LabelDEmo.Text = "详细信息显示"
        '
        'ProgressBarDownload
        '
        Me.ProgressBarDownload.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgressBarDownload.Location = New System.Drawing.Point(783, 3)
        Me.ProgressBarDownload.Name = "ProgressBarDownload"
        Me.ProgressBarDownload.Size = New System.Drawing.Size(372, 28)
        Me.ProgressBarDownload.TabIndex = 9
        Me.ProgressBarDownload.Text = "ProgressBarX1"
        '
        'PanelEx2
        '
        Me.PanelEx2.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx2.Controls.Add(Me.TableLayoutPanelOilReport)
        Me.PanelEx2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx2.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx2.Name = "PanelEx2"
        Me.PanelEx2.Size = New System.Drawing.Size(1158, 546)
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
        Me.ContextMenuStripSaveDgv.Size = New System.Drawing.Size(150, 48)
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.保存为EXCELToolStripMenuItem, Me.保存为文本ToolStripMenuItem})
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.保存ToolStripMenuItem.Text = "保存报表"
        '
        '保存为EXCELToolStripMenuItem
        '
        Me.保存为EXCELToolStripMenuItem.Name = "保存为EXCELToolStripMenuItem"
        Me.保存为EXCELToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.保存为EXCELToolStripMenuItem.Text = "保存为EXCEL"
        '
        '保存为文本ToolStripMenuItem
        '
        Me.保存为文本ToolStripMenuItem.Name = "保存为文本ToolStripMenuItem"
        Me.保存为文本ToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.保存为文本ToolStripMenuItem.Text = "保存为文本"
        '
        '保存统计表ToolStripMenuItem
        '
        Me.保存统计表ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EXCELToolStripMenuItem, Me.TXTToolStripMenuItem})
        Me.保存统计表ToolStripMenuItem.Name = "保存统计表ToolStripMenuItem"
        Me.保存统计表ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.保存统计表ToolStripMenuItem.Text = "保存统计表"
        '
        'EXCELToolStripMenuItem
        '
        Me.EXCELToolStripMenuItem.Name = "EXCELToolStripMenuItem"
        Me.EXCELToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.EXCELToolStripMenuItem.Text = "EXCEL"
        '
        'TXTToolStripMenuItem
        '
        Me.TXTToolStripMenuItem.Name = "TXTToolStripMenuItem"
        Me.TXTToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.TXTToolStripMenuItem.Text = "TXT"
        '
        'FormOilReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1158, 546)
        Me.Controls.Add(Me.PanelEx2)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = My.Resources.Resources.gpsico
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormOilReport"
        Me.TabText = "精确统计报表"
        Me.Text = "精确统计报表"
        Me.TableLayoutPanelOilReport.ResumeLayout(False)
        Me.PanelEx3.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.PanelOil.ResumeLayout(False)
        Me.YTabControl1.ResumeLayout(False)
        Me.TabPageChartReport.ResumeLayout(False)
        CType(Me.ChartReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripOil.ResumeLayout(False)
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
        Me.PanelEx2.ResumeLayout(False)
        Me.ContextMenuStripSaveDgv.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonDownloadOil As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents TableLayoutPanelOilReport As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents ContextMenuStripOil As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 保存到文件ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存图形ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialogOil As System.Windows.Forms.SaveFileDialog
    Friend WithEvents 打印ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelMain As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents BAckgroundWorkerOil As System.ComponentModel.BackgroundWorker
    Friend WithEvents UserControlDateTimePickerOilReport As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents ButtonTrAckPlay As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ContextMenuStripSaveDgv As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelOil As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents 保存为EXCELToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存为文本ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存统计表ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EXCELToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TXTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemZoomIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemZoomOut As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ChartReport As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents PanelEx3 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents PanelEx1 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents PanelEx2 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents ProgressBarDownload As System.Windows.Forms.ProgressBar
    Friend WithEvents LabelDisplayDetails As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelDEmo As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents YTabControl1 As WindowsControlLibrary.MyControls.YTabControl
    Friend WithEvents TabPageChartReport As System.Windows.Forms.TabPage
    Friend WithEvents TabPageoilDgv As System.Windows.Forms.TabPage
    Friend WithEvents oilDgv As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents YDataGridView1 As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents TabPageoilReportDgv As System.Windows.Forms.TabPage
    Friend WithEvents oilReportDgv As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents TabPageOilAdd As System.Windows.Forms.TabPage
    Friend WithEvents YDataGridViewOilAdd As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents TabPageOilSub As System.Windows.Forms.TabPage
    Friend WithEvents YDataGridViewOilSub As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents TabPageAbnormalOilSub As System.Windows.Forms.TabPage
    Friend WithEvents TabPageAbnormalOilAdd As System.Windows.Forms.TabPage
    Friend WithEvents YDataGridViewAbnormalOilSub As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents YDataGridViewAbnormalOilAdd As WindowsControlLibrary.MyControls.YDataGridView

End Class
