Partial Class FrmTrack
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTrack))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ContextMenuStripTrack = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemZoomIN = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemPan = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemArrow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存线路ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存为导航线路ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.发到终端ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导入线路ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonPan = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonArrow = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonCenter = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonDistance = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabelSelect = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonExport = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonExportExcel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonPrintTrack = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripLabelProcess = New System.Windows.Forms.ToolStripLabel()
        Me.TimerTrack = New System.Windows.Forms.Timer(Me.components)
        Me.TimerForClose = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTipInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.BackgroundWorkerBatchForOilTrack = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorkerTrack = New System.ComponentModel.BackgroundWorker()
        Me.TableLayoutPanelMain = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.PanelEx1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.SplitContainer1 = New WindowsControlLibrary.MyControls.YSplitContainer()
        Me.GMapControlTrack = New GMap.NET.WindowsForms.GMapControl()
        Me.TableLayoutPanelControl = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.GroupBoxGroup = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ComboBoxGroup = New System.Windows.Forms.ComboBox()
        Me.DataGridViewTrack = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.GroupBoxVehicle = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ComboBoxVehicleList = New System.Windows.Forms.ComboBox()
        Me.UserControlDateTimePickerTrack = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.YGroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.CheckBoxStopPoint = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDownZero = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTrackLine = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTrackPoint = New System.Windows.Forms.CheckBox()
        Me.CheckBoxIsValide = New System.Windows.Forms.CheckBox()
        Me.BtnTrackDownload = New WindowsControlLibrary.MyControls.YNButton()
        Me.btnTrackPlay = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonReport = New WindowsControlLibrary.MyControls.YNButton()
        Me.TrackBarTrackControl = New System.Windows.Forms.TrackBar()
        Me.TrackBarInterval = New System.Windows.Forms.TrackBar()
        Me.vehicleNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.speed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColAreaName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lng = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.angle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnFangXiang = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IsValide = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.currentTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIsValide = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDistance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAltitude = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTemp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnVoltage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnLoadon = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnWeight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnPresure = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAccX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAccY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAccZ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOther = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStripTrack.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TableLayoutPanelControl.SuspendLayout()
        Me.GroupBoxGroup.SuspendLayout()
        CType(Me.DataGridViewTrack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxVehicle.SuspendLayout()
        Me.YGroupBox1.SuspendLayout()
        CType(Me.TrackBarTrackControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStripTrack
        '
        Me.ContextMenuStripTrack.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemZoomIN, Me.ToolStripMenuItemZoomOut, Me.ToolStripMenuItemPan, Me.ToolStripMenuItemArrow, Me.ToolStripSeparator3, Me.ToolStripMenuItemDelete, Me.保存线路ToolStripMenuItem, Me.保存为导航线路ToolStripMenuItem, Me.发到终端ToolStripMenuItem, Me.导入线路ToolStripMenuItem})
        Me.ContextMenuStripTrack.Name = "ContextMenuStripTrack"
        Me.ContextMenuStripTrack.Size = New System.Drawing.Size(119, 208)
        '
        'ToolStripMenuItemZoomIN
        '
        Me.ToolStripMenuItemZoomIN.Name = "ToolStripMenuItemZoomIN"
        Me.ToolStripMenuItemZoomIN.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemZoomIN.Text = "放大"
        '
        'ToolStripMenuItemZoomOut
        '
        Me.ToolStripMenuItemZoomOut.Name = "ToolStripMenuItemZoomOut"
        Me.ToolStripMenuItemZoomOut.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemZoomOut.Text = "缩小"
        '
        'ToolStripMenuItemPan
        '
        Me.ToolStripMenuItemPan.Name = "ToolStripMenuItemPan"
        Me.ToolStripMenuItemPan.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemPan.Text = "平移"
        '
        'ToolStripMenuItemArrow
        '
        Me.ToolStripMenuItemArrow.Name = "ToolStripMenuItemArrow"
        Me.ToolStripMenuItemArrow.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemArrow.Text = "箭头"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(115, 6)
        '
        'ToolStripMenuItemDelete
        '
        Me.ToolStripMenuItemDelete.Name = "ToolStripMenuItemDelete"
        Me.ToolStripMenuItemDelete.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemDelete.Text = "删除"
        '
        '保存线路ToolStripMenuItem
        '
        Me.保存线路ToolStripMenuItem.Name = "保存线路ToolStripMenuItem"
        Me.保存线路ToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.保存线路ToolStripMenuItem.Text = "保存线路"
        '
        '保存为导航线路ToolStripMenuItem
        '
        Me.保存为导航线路ToolStripMenuItem.Name = "保存为导航线路ToolStripMenuItem"
        Me.保存为导航线路ToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.保存为导航线路ToolStripMenuItem.Text = "导出线路"
        '
        '发到终端ToolStripMenuItem
        '
        Me.发到终端ToolStripMenuItem.Name = "发到终端ToolStripMenuItem"
        Me.发到终端ToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.发到终端ToolStripMenuItem.Text = "发到终端"
        '
        '导入线路ToolStripMenuItem
        '
        Me.导入线路ToolStripMenuItem.Name = "导入线路ToolStripMenuItem"
        Me.导入线路ToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.导入线路ToolStripMenuItem.Text = "导入线路"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.ToolStrip1.BackgroundImage = My.Resources.命令类小导航条
        Me.ToolStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonZoomIn, Me.ToolStripButtonZoomOut, Me.ToolStripButtonPan, Me.ToolStripButtonArrow, Me.ToolStripButtonCenter, Me.ToolStripSeparator1, Me.ToolStripButtonDistance, Me.ToolStripLabelSelect, Me.ToolStripSeparator2, Me.ToolStripButtonExport, Me.ToolStripButtonExportExcel, Me.ToolStripButtonPrintTrack, Me.ToolStripSeparator4, Me.ToolStripProgressBar, Me.ToolStripLabelProcess})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1053, 39)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "工具栏"
        '
        'ToolStripButtonZoomIn
        '
        Me.ToolStripButtonZoomIn.Image = CType(resources.GetObject("ToolStripButtonZoomIn.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomIn.Name = "ToolStripButtonZoomIn"
        Me.ToolStripButtonZoomIn.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripButtonZoomIn.Text = "放大"
        Me.ToolStripButtonZoomIn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonZoomOut
        '
        Me.ToolStripButtonZoomOut.Image = CType(resources.GetObject("ToolStripButtonZoomOut.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomOut.Name = "ToolStripButtonZoomOut"
        Me.ToolStripButtonZoomOut.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripButtonZoomOut.Text = "缩小"
        Me.ToolStripButtonZoomOut.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonPan
        '
        Me.ToolStripButtonPan.Image = My.Resources.平移
        Me.ToolStripButtonPan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPan.Name = "ToolStripButtonPan"
        Me.ToolStripButtonPan.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripButtonPan.Text = "平移"
        Me.ToolStripButtonPan.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonArrow
        '
        Me.ToolStripButtonArrow.Image = My.Resources.箭头
        Me.ToolStripButtonArrow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonArrow.Name = "ToolStripButtonArrow"
        Me.ToolStripButtonArrow.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripButtonArrow.Text = "箭头"
        Me.ToolStripButtonArrow.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonCenter
        '
        Me.ToolStripButtonCenter.Image = My.Resources.居中
        Me.ToolStripButtonCenter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCenter.Name = "ToolStripButtonCenter"
        Me.ToolStripButtonCenter.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripButtonCenter.Text = "居中"
        Me.ToolStripButtonCenter.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripButtonDistance
        '
        Me.ToolStripButtonDistance.Image = My.Resources.测距
        Me.ToolStripButtonDistance.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDistance.Name = "ToolStripButtonDistance"
        Me.ToolStripButtonDistance.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripButtonDistance.Text = "测距"
        Me.ToolStripButtonDistance.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripLabelSelect
        '
        Me.ToolStripLabelSelect.Image = My.Resources.选择
        Me.ToolStripLabelSelect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripLabelSelect.Name = "ToolStripLabelSelect"
        Me.ToolStripLabelSelect.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripLabelSelect.Text = "选择"
        Me.ToolStripLabelSelect.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripButtonExport
        '
        Me.ToolStripButtonExport.Image = My.Resources.导出文本
        Me.ToolStripButtonExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonExport.Name = "ToolStripButtonExport"
        Me.ToolStripButtonExport.Size = New System.Drawing.Size(51, 36)
        Me.ToolStripButtonExport.Text = "导出TXT"
        Me.ToolStripButtonExport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonExport.ToolTipText = "导出记录"
        '
        'ToolStripButtonExportExcel
        '
        Me.ToolStripButtonExportExcel.Image = My.Resources.导出表格
        Me.ToolStripButtonExportExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonExportExcel.Name = "ToolStripButtonExportExcel"
        Me.ToolStripButtonExportExcel.Size = New System.Drawing.Size(63, 36)
        Me.ToolStripButtonExportExcel.Text = "导出EXCEL"
        Me.ToolStripButtonExportExcel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonPrintTrack
        '
        Me.ToolStripButtonPrintTrack.Image = My.Resources.打印轨迹
        Me.ToolStripButtonPrintTrack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPrintTrack.Name = "ToolStripButtonPrintTrack"
        Me.ToolStripButtonPrintTrack.Size = New System.Drawing.Size(57, 36)
        Me.ToolStripButtonPrintTrack.Text = "打印轨迹"
        Me.ToolStripButtonPrintTrack.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripProgressBar
        '
        Me.ToolStripProgressBar.Name = "ToolStripProgressBar"
        Me.ToolStripProgressBar.Size = New System.Drawing.Size(100, 36)
        Me.ToolStripProgressBar.Step = 1
        Me.ToolStripProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'ToolStripLabelProcess
        '
        Me.ToolStripLabelProcess.Name = "ToolStripLabelProcess"
        Me.ToolStripLabelProcess.Size = New System.Drawing.Size(53, 36)
        Me.ToolStripLabelProcess.Text = "进度信息"
        '
        'ToolTipInfo
        '
        Me.ToolTipInfo.IsBalloon = True
        Me.ToolTipInfo.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipInfo.ToolTipTitle = "信息提示"
        '
        'BackgroundWorkerBatchForOilTrack
        '
        Me.BackgroundWorkerBatchForOilTrack.WorkerReportsProgress = True
        Me.BackgroundWorkerBatchForOilTrack.WorkerSupportsCancellation = True
        '
        'BackgroundWorkerTrack
        '
        Me.BackgroundWorkerTrack.WorkerReportsProgress = True
        Me.BackgroundWorkerTrack.WorkerSupportsCancellation = True
        '
        'TableLayoutPanelMain
        '
        Me.TableLayoutPanelMain.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelMain.ColumnCount = 1
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.Controls.Add(Me.PanelEx1, 0, 0)
        Me.TableLayoutPanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelMain.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 2
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(1053, 741)
        Me.TableLayoutPanelMain.TabIndex = 11
        '
        'PanelEx1
        '
        Me.PanelEx1.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx1.Controls.Add(Me.SplitContainer1)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(2, 2)
        Me.PanelEx1.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelEx1.Name = "PanelEx1"
        Me.TableLayoutPanelMain.SetRowSpan(Me.PanelEx1, 2)
        Me.PanelEx1.Size = New System.Drawing.Size(1049, 737)
        Me.PanelEx1.TabIndex = 10
        Me.PanelEx1.Text = "PanelEx1"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GMapControlTrack)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TableLayoutPanelControl)
        Me.SplitContainer1.Size = New System.Drawing.Size(1049, 737)
        Me.SplitContainer1.SplitterDistance = 439
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 1
        '
        'GMapControlTrack
        '
        Me.GMapControlTrack.Bearing = 0.0!
        Me.GMapControlTrack.CanDragMap = True
        Me.GMapControlTrack.ContextMenuStrip = Me.ContextMenuStripTrack
        Me.GMapControlTrack.CursorBefore = System.Windows.Forms.Cursors.Default
        Me.GMapControlTrack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GMapControlTrack.EmptyTileColor = System.Drawing.Color.Navy
        Me.GMapControlTrack.GrayScaleMode = False
        Me.GMapControlTrack.HelperLineOption = GMap.NET.WindowsForms.HelperLineOptions.DontShow
        Me.GMapControlTrack.LevelsKeepInMemmory = 5
        Me.GMapControlTrack.Location = New System.Drawing.Point(0, 0)
        Me.GMapControlTrack.MarkersEnabled = True
        Me.GMapControlTrack.MaxZoom = 17
        Me.GMapControlTrack.MinZoom = 2
        Me.GMapControlTrack.MouseWheelZoomType = GMap.NET.MouseWheelZoomType.MousePositionAndCenter
        Me.GMapControlTrack.Name = "GMapControlTrack"
        Me.GMapControlTrack.NegativeMode = False
        Me.GMapControlTrack.PolygonsEnabled = True
        Me.GMapControlTrack.RetryLoadTile = 0
        Me.GMapControlTrack.RoutesEnabled = True
        Me.GMapControlTrack.ScaleMode = GMap.NET.WindowsForms.ScaleModes.[Integer]
        Me.GMapControlTrack.SelectedAreaFillColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.GMapControlTrack.ShowTileGridLines = False
        Me.GMapControlTrack.Size = New System.Drawing.Size(1049, 439)
        Me.GMapControlTrack.TabIndex = 0
        Me.GMapControlTrack.Zoom = 0.0R
        '
        'TableLayoutPanelControl
        '
        Me.TableLayoutPanelControl.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelControl.ColumnCount = 8
        Me.TableLayoutPanelControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanelControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanelControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 460.0!))
        Me.TableLayoutPanelControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanelControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanelControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanelControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanelControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 289.0!))
        Me.TableLayoutPanelControl.Controls.Add(Me.GroupBoxGroup, 0, 0)
        Me.TableLayoutPanelControl.Controls.Add(Me.DataGridViewTrack, 0, 2)
        Me.TableLayoutPanelControl.Controls.Add(Me.GroupBoxVehicle, 1, 0)
        Me.TableLayoutPanelControl.Controls.Add(Me.UserControlDateTimePickerTrack, 2, 0)
        Me.TableLayoutPanelControl.Controls.Add(Me.YGroupBox1, 2, 1)
        Me.TableLayoutPanelControl.Controls.Add(Me.BtnTrackDownload, 3, 0)
        Me.TableLayoutPanelControl.Controls.Add(Me.btnTrackPlay, 4, 0)
        Me.TableLayoutPanelControl.Controls.Add(Me.ButtonReport, 5, 0)
        Me.TableLayoutPanelControl.Controls.Add(Me.TrackBarTrackControl, 6, 0)
        Me.TableLayoutPanelControl.Controls.Add(Me.TrackBarInterval, 6, 1)
        Me.TableLayoutPanelControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelControl.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelControl.Name = "TableLayoutPanelControl"
        Me.TableLayoutPanelControl.RowCount = 3
        Me.TableLayoutPanelControl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanelControl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanelControl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelControl.Size = New System.Drawing.Size(1049, 295)
        Me.TableLayoutPanelControl.TabIndex = 21
        '
        'GroupBoxGroup
        '
        Me.GroupBoxGroup.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxGroup.BackgroundImage = CType(resources.GetObject("GroupBoxGroup.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxGroup.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxGroup.Controls.Add(Me.ComboBoxGroup)
        Me.GroupBoxGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxGroup.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxGroup.Location = New System.Drawing.Point(1, 1)
        Me.GroupBoxGroup.Margin = New System.Windows.Forms.Padding(1)
        Me.GroupBoxGroup.Name = "GroupBoxGroup"
        Me.GroupBoxGroup.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.TableLayoutPanelControl.SetRowSpan(Me.GroupBoxGroup, 2)
        Me.GroupBoxGroup.Size = New System.Drawing.Size(98, 46)
        Me.GroupBoxGroup.TabIndex = 26
        Me.GroupBoxGroup.TabStop = False
        Me.GroupBoxGroup.Text = "组列表"
        '
        'ComboBoxGroup
        '
        Me.ComboBoxGroup.FormattingEnabled = True
        Me.ComboBoxGroup.ItemHeight = 12
        Me.ComboBoxGroup.Location = New System.Drawing.Point(3, 18)
        Me.ComboBoxGroup.Margin = New System.Windows.Forms.Padding(1)
        Me.ComboBoxGroup.Name = "ComboBoxGroup"
        Me.ComboBoxGroup.Size = New System.Drawing.Size(93, 20)
        Me.ComboBoxGroup.TabIndex = 0
        '
        'DataGridViewTrack
        '
        Me.DataGridViewTrack.AllowUserToAddRows = False
        Me.DataGridViewTrack.AllowUserToDeleteRows = False
        Me.DataGridViewTrack.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.DataGridViewTrack.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewTrack.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridViewTrack.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTrack.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewTrack.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewTrack.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.vehicleNo, Me.speed, Me.ColAreaName, Me.lng, Me.lat, Me.angle, Me.ColumnFangXiang, Me.IsValide, Me.currentTime, Me.colIsValide, Me.ColumnOil, Me.ColumnDistance, Me.ColumnAltitude, Me.ColumnTemp, Me.ColumnVoltage, Me.ColumnLoadon, Me.ColumnWeight, Me.ColumnPresure, Me.ColumnAccX, Me.ColumnAccY, Me.ColumnAccZ, Me.ColumnOther})
        Me.TableLayoutPanelControl.SetColumnSpan(Me.DataGridViewTrack, 8)
        Me.DataGridViewTrack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewTrack.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridViewTrack.EnableHeadersVisualStyles = False
        Me.DataGridViewTrack.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewTrack.Location = New System.Drawing.Point(3, 51)
        Me.DataGridViewTrack.MultiSelect = False
        Me.DataGridViewTrack.Name = "DataGridViewTrack"
        Me.DataGridViewTrack.ReadOnly = True
        Me.DataGridViewTrack.RowHeadersWidth = 80
        Me.DataGridViewTrack.RowTemplate.Height = 23
        Me.DataGridViewTrack.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewTrack.Size = New System.Drawing.Size(1238, 241)
        Me.DataGridViewTrack.TabIndex = 0
        '
        'GroupBoxVehicle
        '
        Me.GroupBoxVehicle.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxVehicle.BackgroundImage = CType(resources.GetObject("GroupBoxVehicle.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxVehicle.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxVehicle.Controls.Add(Me.ComboBoxVehicleList)
        Me.GroupBoxVehicle.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxVehicle.Location = New System.Drawing.Point(101, 1)
        Me.GroupBoxVehicle.Margin = New System.Windows.Forms.Padding(1)
        Me.GroupBoxVehicle.Name = "GroupBoxVehicle"
        Me.GroupBoxVehicle.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.TableLayoutPanelControl.SetRowSpan(Me.GroupBoxVehicle, 2)
        Me.GroupBoxVehicle.Size = New System.Drawing.Size(98, 46)
        Me.GroupBoxVehicle.TabIndex = 0
        Me.GroupBoxVehicle.TabStop = False
        Me.GroupBoxVehicle.Text = "车辆列表"
        '
        'ComboBoxVehicleList
        '
        Me.ComboBoxVehicleList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxVehicleList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxVehicleList.FormattingEnabled = True
        Me.ComboBoxVehicleList.ItemHeight = 12
        Me.ComboBoxVehicleList.Location = New System.Drawing.Point(3, 18)
        Me.ComboBoxVehicleList.Margin = New System.Windows.Forms.Padding(1)
        Me.ComboBoxVehicleList.Name = "ComboBoxVehicleList"
        Me.ComboBoxVehicleList.Size = New System.Drawing.Size(93, 20)
        Me.ComboBoxVehicleList.TabIndex = 5
        '
        'UserControlDateTimePickerTrack
        '
        Me.UserControlDateTimePickerTrack.BackColor = System.Drawing.Color.Transparent
        Me.UserControlDateTimePickerTrack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlDateTimePickerTrack.EndTime = New Date(2017, 9, 28, 23, 59, 59, 0)
        Me.UserControlDateTimePickerTrack.EndTimeString = "到2017年09月28日23时59分结束"
        Me.UserControlDateTimePickerTrack.Location = New System.Drawing.Point(201, 1)
        Me.UserControlDateTimePickerTrack.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerTrack.Name = "UserControlDateTimePickerTrack"
        Me.UserControlDateTimePickerTrack.ReportTotalString = "报表时间为：2017年09月28日，报表数据从2017年09月28日00时00分开始到2017年09月28日23时59分结束"
        Me.UserControlDateTimePickerTrack.Size = New System.Drawing.Size(458, 22)
        Me.UserControlDateTimePickerTrack.StartTime = New Date(2017, 9, 28, 0, 0, 1, 0)
        Me.UserControlDateTimePickerTrack.StartTimeString = "从2017年09月28日00时00分开始"
        Me.UserControlDateTimePickerTrack.TabIndex = 19
        '
        'YGroupBox1
        '
        Me.YGroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox1.BackgroundImage = CType(resources.GetObject("YGroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.YGroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YGroupBox1.Controls.Add(Me.CheckBoxStopPoint)
        Me.YGroupBox1.Controls.Add(Me.CheckBoxDownZero)
        Me.YGroupBox1.Controls.Add(Me.CheckBoxTrackLine)
        Me.YGroupBox1.Controls.Add(Me.CheckBoxTrackPoint)
        Me.YGroupBox1.Controls.Add(Me.CheckBoxIsValide)
        Me.YGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox1.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox1.Location = New System.Drawing.Point(200, 26)
        Me.YGroupBox1.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.YGroupBox1.Name = "YGroupBox1"
        Me.YGroupBox1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.YGroupBox1.Size = New System.Drawing.Size(460, 22)
        Me.YGroupBox1.TabIndex = 31
        Me.YGroupBox1.TabStop = False
        '
        'CheckBoxStopPoint
        '
        Me.CheckBoxStopPoint.AutoSize = True
        Me.CheckBoxStopPoint.Location = New System.Drawing.Point(3, 3)
        Me.CheckBoxStopPoint.Name = "CheckBoxStopPoint"
        Me.CheckBoxStopPoint.Size = New System.Drawing.Size(60, 16)
        Me.CheckBoxStopPoint.TabIndex = 16
        Me.CheckBoxStopPoint.Text = "停车点"
        '
        'CheckBoxDownZero
        '
        Me.CheckBoxDownZero.AutoSize = True
        Me.CheckBoxDownZero.Location = New System.Drawing.Point(340, 3)
        Me.CheckBoxDownZero.Name = "CheckBoxDownZero"
        Me.CheckBoxDownZero.Size = New System.Drawing.Size(60, 16)
        Me.CheckBoxDownZero.TabIndex = 15
        Me.CheckBoxDownZero.Text = "零数据"
        '
        'CheckBoxTrackLine
        '
        Me.CheckBoxTrackLine.AutoSize = True
        Me.CheckBoxTrackLine.Location = New System.Drawing.Point(64, 3)
        Me.CheckBoxTrackLine.Name = "CheckBoxTrackLine"
        Me.CheckBoxTrackLine.Size = New System.Drawing.Size(60, 16)
        Me.CheckBoxTrackLine.TabIndex = 17
        Me.CheckBoxTrackLine.Text = "轨迹线"
        '
        'CheckBoxTrackPoint
        '
        Me.CheckBoxTrackPoint.AutoSize = True
        Me.CheckBoxTrackPoint.Location = New System.Drawing.Point(126, 3)
        Me.CheckBoxTrackPoint.Name = "CheckBoxTrackPoint"
        Me.CheckBoxTrackPoint.Size = New System.Drawing.Size(60, 16)
        Me.CheckBoxTrackPoint.TabIndex = 18
        Me.CheckBoxTrackPoint.Text = "轨迹点"
        '
        'CheckBoxIsValide
        '
        Me.CheckBoxIsValide.Location = New System.Drawing.Point(404, 2)
        Me.CheckBoxIsValide.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxIsValide.Name = "CheckBoxIsValide"
        Me.CheckBoxIsValide.Size = New System.Drawing.Size(56, 18)
        Me.CheckBoxIsValide.TabIndex = 30
        Me.CheckBoxIsValide.Text = "粗定位"
        '
        'BtnTrackDownload
        '
        Me.BtnTrackDownload.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.BtnTrackDownload.BackColor = System.Drawing.Color.Transparent
        Me.BtnTrackDownload.BackgroundImage = CType(resources.GetObject("BtnTrackDownload.BackgroundImage"), System.Drawing.Image)
        Me.BtnTrackDownload.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BtnTrackDownload.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnTrackDownload.FlatAppearance.BorderSize = 0
        Me.BtnTrackDownload.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.BtnTrackDownload.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.BtnTrackDownload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnTrackDownload.ForeColor = System.Drawing.Color.Black
        Me.BtnTrackDownload.Location = New System.Drawing.Point(663, 3)
        Me.BtnTrackDownload.Name = "BtnTrackDownload"
        Me.TableLayoutPanelControl.SetRowSpan(Me.BtnTrackDownload, 2)
        Me.BtnTrackDownload.Size = New System.Drawing.Size(64, 42)
        Me.BtnTrackDownload.TabIndex = 0
        Me.BtnTrackDownload.Text = "下载"
        Me.BtnTrackDownload.UseVisualStyleBackColor = False
        '
        'btnTrackPlay
        '
        Me.btnTrackPlay.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnTrackPlay.BackColor = System.Drawing.Color.Transparent
        Me.btnTrackPlay.BackgroundImage = CType(resources.GetObject("btnTrackPlay.BackgroundImage"), System.Drawing.Image)
        Me.btnTrackPlay.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnTrackPlay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnTrackPlay.Enabled = False
        Me.btnTrackPlay.FlatAppearance.BorderSize = 0
        Me.btnTrackPlay.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnTrackPlay.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnTrackPlay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTrackPlay.ForeColor = System.Drawing.Color.Black
        Me.btnTrackPlay.Location = New System.Drawing.Point(733, 3)
        Me.btnTrackPlay.Name = "btnTrackPlay"
        Me.TableLayoutPanelControl.SetRowSpan(Me.btnTrackPlay, 2)
        Me.btnTrackPlay.Size = New System.Drawing.Size(69, 42)
        Me.btnTrackPlay.TabIndex = 7
        Me.btnTrackPlay.Text = "回放"
        Me.btnTrackPlay.UseVisualStyleBackColor = False
        '
        'ButtonReport
        '
        Me.ButtonReport.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonReport.BackColor = System.Drawing.Color.Transparent
        Me.ButtonReport.BackgroundImage = CType(resources.GetObject("ButtonReport.BackgroundImage"), System.Drawing.Image)
        Me.ButtonReport.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonReport.FlatAppearance.BorderSize = 0
        Me.ButtonReport.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonReport.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonReport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonReport.ForeColor = System.Drawing.Color.Black
        Me.ButtonReport.Location = New System.Drawing.Point(808, 3)
        Me.ButtonReport.Name = "ButtonReport"
        Me.TableLayoutPanelControl.SetRowSpan(Me.ButtonReport, 2)
        Me.ButtonReport.Size = New System.Drawing.Size(69, 42)
        Me.ButtonReport.TabIndex = 27
        Me.ButtonReport.Text = "报表"
        Me.ButtonReport.UseVisualStyleBackColor = False
        '
        'TrackBarTrackControl
        '
        Me.TableLayoutPanelControl.SetColumnSpan(Me.TrackBarTrackControl, 2)
        Me.TrackBarTrackControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrackBarTrackControl.Location = New System.Drawing.Point(882, 2)
        Me.TrackBarTrackControl.Margin = New System.Windows.Forms.Padding(2)
        Me.TrackBarTrackControl.Name = "TrackBarTrackControl"
        Me.TrackBarTrackControl.Size = New System.Drawing.Size(360, 20)
        Me.TrackBarTrackControl.TabIndex = 28
        Me.TrackBarTrackControl.Text = "回放控制"
        '
        'TrackBarInterval
        '
        Me.TableLayoutPanelControl.SetColumnSpan(Me.TrackBarInterval, 2)
        Me.TrackBarInterval.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrackBarInterval.Location = New System.Drawing.Point(882, 26)
        Me.TrackBarInterval.Margin = New System.Windows.Forms.Padding(2)
        Me.TrackBarInterval.Maximum = 300
        Me.TrackBarInterval.Minimum = 10
        Me.TrackBarInterval.Name = "TrackBarInterval"
        Me.TrackBarInterval.Size = New System.Drawing.Size(360, 20)
        Me.TrackBarInterval.TabIndex = 29
        Me.TrackBarInterval.Text = "快慢"
        Me.TrackBarInterval.TickFrequency = 10
        Me.TrackBarInterval.Value = 50
        '
        'vehicleNo
        '
        Me.vehicleNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.vehicleNo.FillWeight = 336.9721!
        Me.vehicleNo.HeaderText = "车牌号"
        Me.vehicleNo.Name = "vehicleNo"
        Me.vehicleNo.ReadOnly = True
        Me.vehicleNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.vehicleNo.Width = 80
        '
        'speed
        '
        Me.speed.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle3.Format = "N2"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.speed.DefaultCellStyle = DataGridViewCellStyle3
        Me.speed.FillWeight = 70.40311!
        Me.speed.HeaderText = "速度"
        Me.speed.Name = "speed"
        Me.speed.ReadOnly = True
        Me.speed.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.speed.Width = 60
        '
        'ColAreaName
        '
        Me.ColAreaName.FillWeight = 70.40311!
        Me.ColAreaName.HeaderText = "所在地"
        Me.ColAreaName.Name = "ColAreaName"
        Me.ColAreaName.ReadOnly = True
        Me.ColAreaName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'lng
        '
        Me.lng.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle4.Format = "N5"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.lng.DefaultCellStyle = DataGridViewCellStyle4
        Me.lng.FillWeight = 40.60912!
        Me.lng.HeaderText = "经度"
        Me.lng.Name = "lng"
        Me.lng.ReadOnly = True
        Me.lng.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'lat
        '
        Me.lat.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle5.Format = "N5"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.lat.DefaultCellStyle = DataGridViewCellStyle5
        Me.lat.FillWeight = 70.40311!
        Me.lat.HeaderText = "纬度"
        Me.lat.Name = "lat"
        Me.lat.ReadOnly = True
        Me.lat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'angle
        '
        Me.angle.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.angle.FillWeight = 70.40311!
        Me.angle.HeaderText = "方向1"
        Me.angle.Name = "angle"
        Me.angle.ReadOnly = True
        Me.angle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.angle.Visible = False
        Me.angle.Width = 60
        '
        'ColumnFangXiang
        '
        Me.ColumnFangXiang.HeaderText = "方向"
        Me.ColumnFangXiang.Name = "ColumnFangXiang"
        Me.ColumnFangXiang.ReadOnly = True
        Me.ColumnFangXiang.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnFangXiang.ToolTipText = "显示车辆方向"
        '
        'IsValide
        '
        Me.IsValide.HeaderText = "有效"
        Me.IsValide.Name = "IsValide"
        Me.IsValide.ReadOnly = True
        '
        'currentTime
        '
        Me.currentTime.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.currentTime.FillWeight = 70.40311!
        Me.currentTime.HeaderText = "时间"
        Me.currentTime.Name = "currentTime"
        Me.currentTime.ReadOnly = True
        Me.currentTime.Width = 160
        '
        'colIsValide
        '
        Me.colIsValide.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colIsValide.FillWeight = 70.40311!
        Me.colIsValide.HeaderText = "是否点火"
        Me.colIsValide.Name = "colIsValide"
        Me.colIsValide.ReadOnly = True
        Me.colIsValide.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colIsValide.Width = 80
        '
        'ColumnOil
        '
        Me.ColumnOil.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnOil.HeaderText = "油耗"
        Me.ColumnOil.Name = "ColumnOil"
        Me.ColumnOil.ReadOnly = True
        Me.ColumnOil.Width = 70
        '
        'ColumnDistance
        '
        Me.ColumnDistance.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnDistance.HeaderText = "里程"
        Me.ColumnDistance.Name = "ColumnDistance"
        Me.ColumnDistance.ReadOnly = True
        Me.ColumnDistance.Width = 70
        '
        'ColumnAltitude
        '
        Me.ColumnAltitude.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnAltitude.HeaderText = "海拔"
        Me.ColumnAltitude.Name = "ColumnAltitude"
        Me.ColumnAltitude.ReadOnly = True
        Me.ColumnAltitude.Width = 70
        '
        'ColumnTemp
        '
        Me.ColumnTemp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnTemp.HeaderText = "温度"
        Me.ColumnTemp.Name = "ColumnTemp"
        Me.ColumnTemp.ReadOnly = True
        Me.ColumnTemp.Width = 70
        '
        'ColumnVoltage
        '
        Me.ColumnVoltage.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle6.Format = "p"
        DataGridViewCellStyle6.NullValue = "0"
        Me.ColumnVoltage.DefaultCellStyle = DataGridViewCellStyle6
        Me.ColumnVoltage.HeaderText = "电量"
        Me.ColumnVoltage.Name = "ColumnVoltage"
        Me.ColumnVoltage.ReadOnly = True
        Me.ColumnVoltage.Width = 70
        '
        'ColumnLoadon
        '
        Me.ColumnLoadon.HeaderText = "LoadOn"
        Me.ColumnLoadon.Name = "ColumnLoadon"
        Me.ColumnLoadon.ReadOnly = True
        '
        'ColumnWeight
        '
        Me.ColumnWeight.HeaderText = "重量"
        Me.ColumnWeight.Name = "ColumnWeight"
        Me.ColumnWeight.ReadOnly = True
        '
        'ColumnPresure
        '
        Me.ColumnPresure.HeaderText = "压力"
        Me.ColumnPresure.Name = "ColumnPresure"
        Me.ColumnPresure.ReadOnly = True
        '
        'ColumnAccX
        '
        Me.ColumnAccX.HeaderText = "纵向加速度"
        Me.ColumnAccX.Name = "ColumnAccX"
        Me.ColumnAccX.ReadOnly = True
        '
        'ColumnAccY
        '
        Me.ColumnAccY.HeaderText = "横向加速度"
        Me.ColumnAccY.Name = "ColumnAccY"
        Me.ColumnAccY.ReadOnly = True
        '
        'ColumnAccZ
        '
        Me.ColumnAccZ.HeaderText = "垂直加速度"
        Me.ColumnAccZ.Name = "ColumnAccZ"
        Me.ColumnAccZ.ReadOnly = True
        '
        'ColumnOther
        '
        Me.ColumnOther.HeaderText = "其它"
        Me.ColumnOther.Name = "ColumnOther"
        Me.ColumnOther.ReadOnly = True
        '
        'FrmTrack
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = False
        Me.ClientSize = New System.Drawing.Size(1053, 741)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TableLayoutPanelMain)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = My.Resources.gpsico
        Me.Name = "FrmTrack"
        Me.ShowInTaskbar = False
        Me.TabText = "轨迹回放"
        Me.Text = "轨迹回放"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ContextMenuStripTrack.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TableLayoutPanelControl.ResumeLayout(False)
        Me.TableLayoutPanelControl.PerformLayout()
        Me.GroupBoxGroup.ResumeLayout(False)
        CType(Me.DataGridViewTrack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxVehicle.ResumeLayout(False)
        Me.YGroupBox1.ResumeLayout(False)
        Me.YGroupBox1.PerformLayout()
        CType(Me.TrackBarTrackControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ContextMenuStripTrack As System.Windows.Forms.ContextMenuStrip

    Friend WithEvents ToolStripMenuItemZoomIN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemZoomOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemPan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemArrow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存线路ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 发到终端ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导入线路ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents 保存为导航线路ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonPan As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonArrow As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonCenter As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonDistance As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabelSelect As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripLabelProcess As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TimerTrack As System.Windows.Forms.Timer
    Friend WithEvents TimerForClose As System.Windows.Forms.Timer
    Friend WithEvents ToolTipInfo As System.Windows.Forms.ToolTip
    Friend WithEvents BackgroundWorkerBatchForOilTrack As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorkerTrack As System.ComponentModel.BackgroundWorker
    Friend WithEvents ToolStripButtonExportExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonPrintTrack As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TableLayoutPanelMain As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents PanelEx1 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents SplitContainer1 As WindowsControlLibrary.MyControls.YSplitContainer
    Friend WithEvents GMapControlTrack As GMap.NET.WindowsForms.GMapControl
    Friend WithEvents TableLayoutPanelControl As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents GroupBoxGroup As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents ComboBoxGroup As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridViewTrack As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents GroupBoxVehicle As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents ComboBoxVehicleList As System.Windows.Forms.ComboBox
    Friend WithEvents UserControlDateTimePickerTrack As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents YGroupBox1 As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents CheckBoxStopPoint As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDownZero As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTrackLine As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTrackPoint As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxIsValide As System.Windows.Forms.CheckBox
    Friend WithEvents BtnTrackDownload As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents btnTrackPlay As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonReport As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents TrackBarTrackControl As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBarInterval As System.Windows.Forms.TrackBar
    Friend WithEvents vehicleNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents speed As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColAreaName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lng As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents angle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnFangXiang As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IsValide As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents currentTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIsValide As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnOil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDistance As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnAltitude As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTemp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnVoltage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnLoadon As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnWeight As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnPresure As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnAccX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnAccY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnAccZ As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnOther As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
