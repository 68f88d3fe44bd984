Partial Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGisClientNew))
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ContextMenuStripCommon.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemClearContent, Me.保存信息ToolStripMenuItem})
        Me.ContextMenuStripCommon.Name = "ContextMenuStripCommon"
        Me.ContextMenuStripCommon.Size = New System.Drawing.Size(119, 48)
        '
        'ToolStripMenuItemClearContent
        '
        Me.ToolStripMenuItemClearContent.Name = "ToolStripMenuItemClearContent"
        Me.ToolStripMenuItemClearContent.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemClearContent.Text = "清除内容"
        '
        '保存信息ToolStripMenuItem
        '
        Me.保存信息ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.保存为EXCELToolStripMenuItem, Me.保存为文本ToolStripMenuItem})
        Me.保存信息ToolStripMenuItem.Name = "保存信息ToolStripMenuItem"
        Me.保存信息ToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.保存信息ToolStripMenuItem.Text = "保存信息"
        '
        '保存为EXCELToolStripMenuItem
        '
        Me.保存为EXCELToolStripMenuItem.Name = "保存为EXCELToolStripMenuItem"
        Me.保存为EXCELToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.保存为EXCELToolStripMenuItem.Text = "保存为EXCEL"
        '
        '保存为文本ToolStripMenuItem
        '
        Me.保存为文本ToolStripMenuItem.Name = "保存为文本ToolStripMenuItem"
        Me.保存为文本ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.保存为文本ToolStripMenuItem.Text = "保存为文本"
        '
        'NotifyIconGis
        '
        Me.NotifyIconGis.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIconGis.BalloonTipTitle = "熄火报告"
        Me.NotifyIconGis.Icon = CType(resources.GetObject("NotifyIconGis.Icon"), System.Drawing.Icon)
        Me.NotifyIconGis.Text = "UNIGPS客户端"
        Me.NotifyIconGis.Visible = True
        '
        'TimerResort
        '
        Me.TimerResort.Interval = 5000
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AllowMerge = False
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelLinkStatus, Me.ToolStripStatusLabelJingWei, Me.ToolStripStatusLabelDistance, Me.ToolStripStatusLabelOnline, Me.ToolStripStatusLabelLoadOn, Me.ToolStripStatusLabelBiLi, Me.ToolStripStatusLabelAlert, Me.ToolStripStatusLabelTrAck, Me.ToolStripDropDownButtonMessage})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 549)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.ShowItemToolTips = True
        Me.StatusStrip1.Size = New System.Drawing.Size(1125, 24)
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        Me.ToolTipNormal.SetToolTip(Me.StatusStrip1, "状态栏")
        '
        'ToolStripStatusLabelLinkStatus
        '
        Me.ToolStripStatusLabelLinkStatus.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabelLinkStatus.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ToolStripStatusLabelLinkStatus.Name = "ToolStripStatusLabelLinkStatus"
        Me.ToolStripStatusLabelLinkStatus.Size = New System.Drawing.Size(69, 19)
        Me.ToolStripStatusLabelLinkStatus.Text = "连接状态："
        Me.ToolStripStatusLabelLinkStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripStatusLabelLinkStatus.ToolTipText = "连接状态："
        '
        'ToolStripStatusLabelJingWei
        '
        Me.ToolStripStatusLabelJingWei.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabelJingWei.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ToolStripStatusLabelJingWei.Name = "ToolStripStatusLabelJingWei"
        Me.ToolStripStatusLabelJingWei.Size = New System.Drawing.Size(105, 19)
        Me.ToolStripStatusLabelJingWei.Text = "经度： 0,纬度：0"
        Me.ToolStripStatusLabelJingWei.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripStatusLabelJingWei.ToolTipText = "经度： 0,纬度：0"
        '
        'ToolStripStatusLabelDistance
        '
        Me.ToolStripStatusLabelDistance.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabelDistance.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ToolStripStatusLabelDistance.Name = "ToolStripStatusLabelDistance"
        Me.ToolStripStatusLabelDistance.Size = New System.Drawing.Size(45, 19)
        Me.ToolStripStatusLabelDistance.Text = "距离："
        Me.ToolStripStatusLabelDistance.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabelOnline
        '
        Me.ToolStripStatusLabelOnline.AutoToolTip = True
        Me.ToolStripStatusLabelOnline.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabelOnline.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ToolStripStatusLabelOnline.Name = "ToolStripStatusLabelOnline"
        Me.ToolStripStatusLabelOnline.Size = New System.Drawing.Size(45, 19)
        Me.ToolStripStatusLabelOnline.Text = "共计："
        Me.ToolStripStatusLabelOnline.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripStatusLabelOnline.ToolTipText = "在线数量/总数"
        '
        'ToolStripStatusLabelLoadOn
        '
        Me.ToolStripStatusLabelLoadOn.AutoToolTip = True
        Me.ToolStripStatusLabelLoadOn.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabelLoadOn.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ToolStripStatusLabelLoadOn.Name = "ToolStripStatusLabelLoadOn"
        Me.ToolStripStatusLabelLoadOn.Size = New System.Drawing.Size(27, 19)
        Me.ToolStripStatusLabelLoadOn.Text = "0/0"
        Me.ToolStripStatusLabelLoadOn.ToolTipText = "正/反/停"
        '
        'ToolStripStatusLabelBiLi
        '
        Me.ToolStripStatusLabelBiLi.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabelBiLi.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ToolStripStatusLabelBiLi.Name = "ToolStripStatusLabelBiLi"
        Me.ToolStripStatusLabelBiLi.Size = New System.Drawing.Size(45, 19)
        Me.ToolStripStatusLabelBiLi.Text = "比例："
        Me.ToolStripStatusLabelBiLi.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripStatusLabelBiLi.ToolTipText = "地图比例"
        '
        'ToolStripStatusLabelAlert
        '
        Me.ToolStripStatusLabelAlert.AutoSize = False
        Me.ToolStripStatusLabelAlert.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabelAlert.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ToolStripStatusLabelAlert.DoubleClickEnabled = True
        Me.ToolStripStatusLabelAlert.Name = "ToolStripStatusLabelAlert"
        Me.ToolStripStatusLabelAlert.Size = New System.Drawing.Size(60, 19)
        Me.ToolStripStatusLabelAlert.Text = "无报警"
        Me.ToolStripStatusLabelAlert.ToolTipText = "是否报警"
        '
        'ToolStripStatusLabelTrAck
        '
        Me.ToolStripStatusLabelTrAck.AutoToolTip = True
        Me.ToolStripStatusLabelTrAck.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabelTrAck.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ToolStripStatusLabelTrAck.Font = New System.Drawing.Font("Tahoma", 8.5!)
        Me.ToolStripStatusLabelTrAck.Name = "ToolStripStatusLabelTrAck"
        Me.ToolStripStatusLabelTrAck.Size = New System.Drawing.Size(47, 19)
        Me.ToolStripStatusLabelTrAck.Text = "跟踪："
        Me.ToolStripStatusLabelTrAck.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripDropDownButtonMessage
        '
        Me.ToolStripDropDownButtonMessage.BackColor = System.Drawing.Color.Black
        Me.ToolStripDropDownButtonMessage.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripDropDownButtonMessage.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ToolStripDropDownButtonMessage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButtonMessage.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.ToolStripDropDownButtonMessage.Image = CType(resources.GetObject("ToolStripDropDownButtonMessage.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButtonMessage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonMessage.Name = "ToolStripDropDownButtonMessage"
        Me.ToolStripDropDownButtonMessage.Size = New System.Drawing.Size(667, 19)
        Me.ToolStripDropDownButtonMessage.Spring = True
        Me.ToolStripDropDownButtonMessage.Text = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButtonMessage.ToolTipText = "消息"
        '
        'ComboBoxGroup
        '
        Me.ComboBoxGroup.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxGroup.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxGroup.FormattingEnabled = True
        Me.ComboBoxGroup.ItemHeight = 12
        Me.ComboBoxGroup.Location = New System.Drawing.Point(46, 2)
        Me.ComboBoxGroup.Name = "ComboBoxGroup"
        Me.ComboBoxGroup.Size = New System.Drawing.Size(110, 20)
        Me.ComboBoxGroup.TabIndex = 0
        Me.ToolTipNormal.SetToolTip(Me.ComboBoxGroup, "选择相应的分组，下面的列表会显示相应分组的车辆")
        '
        'ComboBoxVehicleList
        '
        Me.ComboBoxVehicleList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxVehicleList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxVehicleList.FormattingEnabled = True
        Me.ComboBoxVehicleList.ItemHeight = 12
        Me.ComboBoxVehicleList.Location = New System.Drawing.Point(215, 2)
        Me.ComboBoxVehicleList.Name = "ComboBoxVehicleList"
        Me.ComboBoxVehicleList.Size = New System.Drawing.Size(110, 20)
        Me.ComboBoxVehicleList.Sorted = True
        Me.ComboBoxVehicleList.TabIndex = 2
        Me.ToolTipNormal.SetToolTip(Me.ComboBoxVehicleList, "输入完整车牌号，按回车，可直接找到车。如输入不完整，按回车后，请在后面的框内选择车辆")
        '
        'ComboBoxViewList
        '
        Me.ComboBoxViewList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxViewList.FormattingEnabled = True
        Me.ComboBoxViewList.ItemHeight = 12
        Me.ComboBoxViewList.Location = New System.Drawing.Point(563, 2)
        Me.ComboBoxViewList.Name = "ComboBoxViewList"
        Me.ComboBoxViewList.Size = New System.Drawing.Size(100, 20)
        Me.ComboBoxViewList.TabIndex = 5
        Me.ToolTipNormal.SetToolTip(Me.ComboBoxViewList, "将地图调整到适当的位置，然后按保存视图，即可保存。")
        '
        'PanelEx1
        '
        Me.PanelEx1.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx1.Controls.Add(Me.TableLayoutPanelMain)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(1125, 573)
        Me.PanelEx1.TabIndex = 13
        Me.PanelEx1.Text = "PanelEx1"
        '
        'TableLayoutPanelMain
        '
        Me.TableLayoutPanelMain.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelMain.ColumnCount = 1
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.Controls.Add(Me.StatusStrip1, 0, 1)
        Me.TableLayoutPanelMain.Controls.Add(Me.SplitContainer1, 0, 0)
        Me.TableLayoutPanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelMain.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 2
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(1125, 573)
        Me.TableLayoutPanelMain.TabIndex = 3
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.GMapMain)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ToolStripGisMonitor)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControlBottom)
        Me.SplitContainer1.Size = New System.Drawing.Size(1125, 549)
        Me.SplitContainer1.SplitterDistance = 360
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 7
        '
        'GMapMain
        '
        Me.GMapMain.AutoSize = True
        Me.GMapMain.Bearing = 0!
        Me.GMapMain.CanDragMap = True
        Me.GMapMain.ContextMenuStrip = Me.ContextMenuStripMain
        Me.GMapMain.CursorBefore = System.Windows.Forms.Cursors.Default
        Me.GMapMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GMapMain.EmptyTileColor = System.Drawing.Color.Transparent
        Me.GMapMain.GrayScaleMode = False
        Me.GMapMain.HelperLineOption = GMap.NET.WindowsForms.HelperLineOptions.DontShow
        Me.GMapMain.LevelsKeepInMemmory = 5
        Me.GMapMain.Location = New System.Drawing.Point(0, 39)
        Me.GMapMain.Margin = New System.Windows.Forms.Padding(0)
        Me.GMapMain.MarkersEnabled = True
        Me.GMapMain.MaxZoom = 19
        Me.GMapMain.MinZoom = 2
        Me.GMapMain.MouseWheelZoomType = GMap.NET.MouseWheelZoomType.ViewCenter
        Me.GMapMain.Name = "GMapMain"
        Me.GMapMain.NegativeMode = False
        Me.GMapMain.PolygonsEnabled = True
        Me.GMapMain.RetryLoadTile = 0
        Me.GMapMain.RoutesEnabled = True
        Me.GMapMain.ScaleMode = GMap.NET.WindowsForms.ScaleModes.[Integer]
        Me.GMapMain.SelectedAreaFillColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.GMapMain.ShowTileGridLines = False
        Me.GMapMain.Size = New System.Drawing.Size(1125, 321)
        Me.GMapMain.TabIndex = 2
        Me.GMapMain.Zoom = 0R
        '
        'ToolStripGisMonitor
        '
        Me.ToolStripGisMonitor.AccessibleDescription = ""
        Me.ToolStripGisMonitor.AccessibleName = ""
        Me.ToolStripGisMonitor.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.ToolStripGisMonitor.BackgroundImage = My.Resources.Resources.命令类小导航条
        Me.ToolStripGisMonitor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ToolStripGisMonitor.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripGisMonitor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonZoomIn, Me.ToolStripButtonZoomOut, Me.ToolStripButtonPan, Me.ToolStripButtonArrow, Me.ToolStripSeparator1, Me.ToolStripButtonAddLine, Me.ToolStripButtonAddPoint, Me.ToolStripButtonAddZone, Me.ToolStripSeparator2, Me.ToolStripButtonHideRegion, Me.ToolStripButtonHideLine, Me.ToolStripButtonAlertPoint, Me.ToolStripButtonDistance, Me.ToolStripButtonSelectTool, Me.ToolStripButtonFullMap, Me.ToolStripButtonExportMap, Me.ToolStripButtonSaveCurrView, Me.ToolStripButtonPrintMap, Me.ToolStripButtonSearchRect, Me.ToolStripButtonFullScreen, Me.ToolStripTextBoxSearch, Me.ButtonItemSearchPoint, Me.ToolStripLabelMapName, Me.ToolStripDropDownButtonMapSelect})
        Me.ToolStripGisMonitor.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripGisMonitor.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripGisMonitor.Name = "ToolStripGisMonitor"
        Me.ToolStripGisMonitor.Size = New System.Drawing.Size(1125, 39)
        Me.ToolStripGisMonitor.TabIndex = 0
        Me.ToolStripGisMonitor.Text = "Bar2"
        '
        'ToolStripButtonZoomIn
        '
        Me.ToolStripButtonZoomIn.Image = CType(resources.GetObject("ToolStripButtonZoomIn.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomIn.Name = "ToolStripButtonZoomIn"
        Me.ToolStripButtonZoomIn.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripButtonZoomIn.Text = "放大"
        Me.ToolStripButtonZoomIn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonZoomOut
        '
        Me.ToolStripButtonZoomOut.Image = CType(resources.GetObject("ToolStripButtonZoomOut.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomOut.Name = "ToolStripButtonZoomOut"
        Me.ToolStripButtonZoomOut.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripButtonZoomOut.Text = "缩小"
        Me.ToolStripButtonZoomOut.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonPan
        '
        Me.ToolStripButtonPan.Image = My.Resources.Resources.平移
        Me.ToolStripButtonPan.Name = "ToolStripButtonPan"
        Me.ToolStripButtonPan.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripButtonPan.Text = "平移"
        Me.ToolStripButtonPan.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonArrow
        '
        Me.ToolStripButtonArrow.Image = My.Resources.Resources.箭头
        Me.ToolStripButtonArrow.Name = "ToolStripButtonArrow"
        Me.ToolStripButtonArrow.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripButtonArrow.Text = "箭头"
        Me.ToolStripButtonArrow.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripButtonAddLine
        '
        Me.ToolStripButtonAddLine.Image = My.Resources.Resources.增加线
        Me.ToolStripButtonAddLine.Name = "ToolStripButtonAddLine"
        Me.ToolStripButtonAddLine.Size = New System.Drawing.Size(45, 36)
        Me.ToolStripButtonAddLine.Text = "增加线"
        Me.ToolStripButtonAddLine.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonAddPoint
        '
        Me.ToolStripButtonAddPoint.Image = My.Resources.Resources.增加点
        Me.ToolStripButtonAddPoint.Name = "ToolStripButtonAddPoint"
        Me.ToolStripButtonAddPoint.Size = New System.Drawing.Size(45, 36)
        Me.ToolStripButtonAddPoint.Text = "增加点"
        Me.ToolStripButtonAddPoint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonAddZone
        '
        Me.ToolStripButtonAddZone.Image = My.Resources.Resources.增加区域
        Me.ToolStripButtonAddZone.Name = "ToolStripButtonAddZone"
        Me.ToolStripButtonAddZone.Size = New System.Drawing.Size(57, 36)
        Me.ToolStripButtonAddZone.Text = "增加区域"
        Me.ToolStripButtonAddZone.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripButtonHideRegion
        '
        Me.ToolStripButtonHideRegion.Image = My.Resources.Resources.隐藏区域
        Me.ToolStripButtonHideRegion.Name = "ToolStripButtonHideRegion"
        Me.ToolStripButtonHideRegion.Size = New System.Drawing.Size(57, 36)
        Me.ToolStripButtonHideRegion.Text = "隐藏区域"
        Me.ToolStripButtonHideRegion.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonHideLine
        '
        Me.ToolStripButtonHideLine.Image = My.Resources.Resources.隐藏线
        Me.ToolStripButtonHideLine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonHideLine.Name = "ToolStripButtonHideLine"
        Me.ToolStripButtonHideLine.Size = New System.Drawing.Size(45, 36)
        Me.ToolStripButtonHideLine.Text = "隐藏线"
        Me.ToolStripButtonHideLine.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonAlertPoint
        '
        Me.ToolStripButtonAlertPoint.Image = My.Resources.Resources.报警点
        Me.ToolStripButtonAlertPoint.Name = "ToolStripButtonAlertPoint"
        Me.ToolStripButtonAlertPoint.Size = New System.Drawing.Size(45, 36)
        Me.ToolStripButtonAlertPoint.Text = "报警点"
        Me.ToolStripButtonAlertPoint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonDistance
        '
        Me.ToolStripButtonDistance.Image = My.Resources.Resources.测距
        Me.ToolStripButtonDistance.Name = "ToolStripButtonDistance"
        Me.ToolStripButtonDistance.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripButtonDistance.Text = "测距"
        Me.ToolStripButtonDistance.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonSelectTool
        '
        Me.ToolStripButtonSelectTool.Image = My.Resources.Resources.选择
        Me.ToolStripButtonSelectTool.Name = "ToolStripButtonSelectTool"
        Me.ToolStripButtonSelectTool.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripButtonSelectTool.Text = "选择"
        Me.ToolStripButtonSelectTool.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonFullMap
        '
        Me.ToolStripButtonFullMap.Image = My.Resources.Resources.最大视图
        Me.ToolStripButtonFullMap.Name = "ToolStripButtonFullMap"
        Me.ToolStripButtonFullMap.Size = New System.Drawing.Size(57, 36)
        Me.ToolStripButtonFullMap.Text = "最大视图"
        Me.ToolStripButtonFullMap.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonExportMap
        '
        Me.ToolStripButtonExportMap.Image = My.Resources.Resources.导出视图
        Me.ToolStripButtonExportMap.Name = "ToolStripButtonExportMap"
        Me.ToolStripButtonExportMap.Size = New System.Drawing.Size(57, 36)
        Me.ToolStripButtonExportMap.Text = "导出地图"
        Me.ToolStripButtonExportMap.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonSaveCurrView
        '
        Me.ToolStripButtonSaveCurrView.Image = My.Resources.Resources.默认视图
        Me.ToolStripButtonSaveCurrView.Name = "ToolStripButtonSaveCurrView"
        Me.ToolStripButtonSaveCurrView.Size = New System.Drawing.Size(57, 36)
        Me.ToolStripButtonSaveCurrView.Text = "默认视图"
        Me.ToolStripButtonSaveCurrView.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonPrintMap
        '
        Me.ToolStripButtonPrintMap.Image = My.Resources.Resources.打印视图
        Me.ToolStripButtonPrintMap.Name = "ToolStripButtonPrintMap"
        Me.ToolStripButtonPrintMap.Size = New System.Drawing.Size(57, 36)
        Me.ToolStripButtonPrintMap.Text = "打印地图"
        Me.ToolStripButtonPrintMap.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonSearchRect
        '
        Me.ToolStripButtonSearchRect.Image = My.Resources.Resources.区域查车
        Me.ToolStripButtonSearchRect.Name = "ToolStripButtonSearchRect"
        Me.ToolStripButtonSearchRect.Size = New System.Drawing.Size(57, 36)
        Me.ToolStripButtonSearchRect.Text = "区域查车"
        Me.ToolStripButtonSearchRect.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonFullScreen
        '
        Me.ToolStripButtonFullScreen.Image = My.Resources.Resources.全屏
        Me.ToolStripButtonFullScreen.Name = "ToolStripButtonFullScreen"
        Me.ToolStripButtonFullScreen.Size = New System.Drawing.Size(33, 36)
        Me.ToolStripButtonFullScreen.Text = "全屏"
        Me.ToolStripButtonFullScreen.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripTextBoxSearch
        '
        Me.ToolStripTextBoxSearch.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ToolStripTextBoxSearch.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ToolStripTextBoxSearch.MaxDropDownItems = 10
        Me.ToolStripTextBoxSearch.Name = "ToolStripTextBoxSearch"
        Me.ToolStripTextBoxSearch.Size = New System.Drawing.Size(150, 39)
        Me.ToolStripTextBoxSearch.Sorted = True
        '
        'ButtonItemSearchPoint
        '
        Me.ButtonItemSearchPoint.Image = My.Resources.Resources.搜索图标
        Me.ButtonItemSearchPoint.Name = "ButtonItemSearchPoint"
        Me.ButtonItemSearchPoint.Size = New System.Drawing.Size(24, 36)
        '
        'ToolStripLabelMapName
        '
        Me.ToolStripLabelMapName.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripLabelMapName.Name = "ToolStripLabelMapName"
        Me.ToolStripLabelMapName.Size = New System.Drawing.Size(65, 36)
        Me.ToolStripLabelMapName.Text = My.Resources.Resources.strCurrentMap
        Me.ToolStripLabelMapName.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripDropDownButtonMapSelect
        '
        Me.ToolStripDropDownButtonMapSelect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButtonMapSelect.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GoogleMapToolStripMenuItem, Me.ToolStripMenuItemYahoo, Me.ToolStripMenuItemBing, Me.ToolStripMenuItemGaoDe, Me.MapABCToolStripMenuItem, Me.天地图ToolStripMenuItem, Me.百度ToolStripMenuItem, Me.ArcGisToolStripMenuItem, Me.QQToolStripMenuItem})
        Me.ToolStripDropDownButtonMapSelect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonMapSelect.Name = "ToolStripDropDownButtonMapSelect"
        Me.ToolStripDropDownButtonMapSelect.Size = New System.Drawing.Size(66, 16)
        Me.ToolStripDropDownButtonMapSelect.Text = "地图选择"
        '
        'GoogleMapToolStripMenuItem
        '
        Me.GoogleMapToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTextBoxGoogleMap, Me.ToolStripTextBoxGoogleSat, Me.ToolStripTextBoxGoogleHybrid, Me.ToolStripTextBoxGoogleMapChina, Me.ToolStripMenuItemGoogleMapChinaHybrid, Me.Google地形图ToolStripMenuItem})
        Me.GoogleMapToolStripMenuItem.Name = "GoogleMapToolStripMenuItem"
        Me.GoogleMapToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.GoogleMapToolStripMenuItem.Text = "Google地图"
        '
        'ToolStripTextBoxGoogleMap
        '
        Me.ToolStripTextBoxGoogleMap.Name = "ToolStripTextBoxGoogleMap"
        Me.ToolStripTextBoxGoogleMap.Size = New System.Drawing.Size(166, 22)
        Me.ToolStripTextBoxGoogleMap.Text = "GoogleMap"
        '
        'ToolStripTextBoxGoogleSat
        '
        Me.ToolStripTextBoxGoogleSat.Name = "ToolStripTextBoxGoogleSat"
        Me.ToolStripTextBoxGoogleSat.Size = New System.Drawing.Size(166, 22)
        Me.ToolStripTextBoxGoogleSat.Text = "GoogleSat"
        '
        'ToolStripTextBoxGoogleHybrid
        '
        Me.ToolStripTextBoxGoogleHybrid.Name = "ToolStripTextBoxGoogleHybrid"
        Me.ToolStripTextBoxGoogleHybrid.Size = New System.Drawing.Size(166, 22)
        Me.ToolStripTextBoxGoogleHybrid.Text = "Google混合图"
        '
        'ToolStripTextBoxGoogleMapChina
        '
        Me.ToolStripTextBoxGoogleMapChina.Name = "ToolStripTextBoxGoogleMapChina"
        Me.ToolStripTextBoxGoogleMapChina.Size = New System.Drawing.Size(166, 22)
        Me.ToolStripTextBoxGoogleMapChina.Text = "Google中国图"
        '
        'ToolStripMenuItemGoogleMapChinaHybrid
        '
        Me.ToolStripMenuItemGoogleMapChinaHybrid.Name = "ToolStripMenuItemGoogleMapChinaHybrid"
        Me.ToolStripMenuItemGoogleMapChinaHybrid.Size = New System.Drawing.Size(166, 22)
        Me.ToolStripMenuItemGoogleMapChinaHybrid.Text = "Google中国混合图"
        '
        'Google地形图ToolStripMenuItem
        '
        Me.Google地形图ToolStripMenuItem.Name = "Google地形图ToolStripMenuItem"
        Me.Google地形图ToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.Google地形图ToolStripMenuItem.Text = "Google地形图"
        '
        'ToolStripMenuItemYahoo
        '
        Me.ToolStripMenuItemYahoo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemYahooMap, Me.ToolStripMenuItemYahooSat, Me.ToolStripMenuItemYahooMapHybrid, Me.Yahoo中国ToolStripMenuItem})
        Me.ToolStripMenuItemYahoo.Name = "ToolStripMenuItemYahoo"
        Me.ToolStripMenuItemYahoo.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemYahoo.Text = "Yahoo地图"
        '
        'ToolStripMenuItemYahooMap
        '
        Me.ToolStripMenuItemYahooMap.Name = "ToolStripMenuItemYahooMap"
        Me.ToolStripMenuItemYahooMap.Size = New System.Drawing.Size(136, 22)
        Me.ToolStripMenuItemYahooMap.Text = "Yahoo地图"
        '
        'ToolStripMenuItemYahooSat
        '
        Me.ToolStripMenuItemYahooSat.Name = "ToolStripMenuItemYahooSat"
        Me.ToolStripMenuItemYahooSat.Size = New System.Drawing.Size(136, 22)
        Me.ToolStripMenuItemYahooSat.Text = "Yahoo卫星图"
        '
        'ToolStripMenuItemYahooMapHybrid
        '
        Me.ToolStripMenuItemYahooMapHybrid.Name = "ToolStripMenuItemYahooMapHybrid"
        Me.ToolStripMenuItemYahooMapHybrid.Size = New System.Drawing.Size(136, 22)
        Me.ToolStripMenuItemYahooMapHybrid.Text = "Yahoo混合图"
        '
        'Yahoo中国ToolStripMenuItem
        '
        Me.Yahoo中国ToolStripMenuItem.Name = "Yahoo中国ToolStripMenuItem"
        Me.Yahoo中国ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.Yahoo中国ToolStripMenuItem.Text = "Yahoo中国"
        '
        'ToolStripMenuItemBing
        '
        Me.ToolStripMenuItemBing.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemBingMap, Me.ToolStripMenuItemBingSat, Me.ToolStripMenuItemBingHybrid})
        Me.ToolStripMenuItemBing.Name = "ToolStripMenuItemBing"
        Me.ToolStripMenuItemBing.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemBing.Text = "Bing"
        '
        'ToolStripMenuItemBingMap
        '
        Me.ToolStripMenuItemBingMap.Name = "ToolStripMenuItemBingMap"
        Me.ToolStripMenuItemBingMap.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemBingMap.Text = "Bing地图"
        '
        'ToolStripMenuItemBingSat
        '
        Me.ToolStripMenuItemBingSat.Name = "ToolStripMenuItemBingSat"
        Me.ToolStripMenuItemBingSat.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemBingSat.Text = "Bing卫星图"
        '
        'ToolStripMenuItemBingHybrid
        '
        Me.ToolStripMenuItemBingHybrid.Name = "ToolStripMenuItemBingHybrid"
        Me.ToolStripMenuItemBingHybrid.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemBingHybrid.Text = "Bing混合图"
        '
        'ToolStripMenuItemGaoDe
        '
        Me.ToolStripMenuItemGaoDe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GaoDeMapToolStripMenuItem, Me.GaoDeSateMapToolStripMenuItem})
        Me.ToolStripMenuItemGaoDe.Name = "ToolStripMenuItemGaoDe"
        Me.ToolStripMenuItemGaoDe.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemGaoDe.Text = "高德"
        '
        'GaoDeMapToolStripMenuItem
        '
        Me.GaoDeMapToolStripMenuItem.Name = "GaoDeMapToolStripMenuItem"
        Me.GaoDeMapToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.GaoDeMapToolStripMenuItem.Text = "平面地图"
        '
        'GaoDeSateMapToolStripMenuItem
        '
        Me.GaoDeSateMapToolStripMenuItem.Name = "GaoDeSateMapToolStripMenuItem"
        Me.GaoDeSateMapToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.GaoDeSateMapToolStripMenuItem.Text = "卫星地图"
        '
        'MapABCToolStripMenuItem
        '
        Me.MapABCToolStripMenuItem.Name = "MapABCToolStripMenuItem"
        Me.MapABCToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.MapABCToolStripMenuItem.Text = "MapABC"
        '
        '天地图ToolStripMenuItem
        '
        Me.天地图ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.道路图ToolStripMenuItem, Me.卫星图ToolStripMenuItem})
        Me.天地图ToolStripMenuItem.Name = "天地图ToolStripMenuItem"
        Me.天地图ToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.天地图ToolStripMenuItem.Text = "天地图"
        Me.天地图ToolStripMenuItem.Visible = False
        '
        '道路图ToolStripMenuItem
        '
        Me.道路图ToolStripMenuItem.Name = "道路图ToolStripMenuItem"
        Me.道路图ToolStripMenuItem.Size = New System.Drawing.Size(106, 22)
        Me.道路图ToolStripMenuItem.Text = "道路图"
        '
        '卫星图ToolStripMenuItem
        '
        Me.卫星图ToolStripMenuItem.Name = "卫星图ToolStripMenuItem"
        Me.卫星图ToolStripMenuItem.Size = New System.Drawing.Size(106, 22)
        Me.卫星图ToolStripMenuItem.Text = "卫星图"
        '
        '百度ToolStripMenuItem
        '
        Me.百度ToolStripMenuItem.Name = "百度ToolStripMenuItem"
        Me.百度ToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.百度ToolStripMenuItem.Text = "百度"
        Me.百度ToolStripMenuItem.Visible = False
        '
        'ArcGisToolStripMenuItem
        '
        Me.ArcGisToolStripMenuItem.Name = "ArcGisToolStripMenuItem"
        Me.ArcGisToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.ArcGisToolStripMenuItem.Text = "ArcGis"
        '
        'QQToolStripMenuItem
        '
        Me.QQToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.平面ToolStripMenuItem, Me.卫星ToolStripMenuItem, Me.地形图ToolStripMenuItem})
        Me.QQToolStripMenuItem.Name = "QQToolStripMenuItem"
        Me.QQToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.QQToolStripMenuItem.Text = "QQ"
        '
        '平面ToolStripMenuItem
        '
        Me.平面ToolStripMenuItem.Name = "平面ToolStripMenuItem"
        Me.平面ToolStripMenuItem.Size = New System.Drawing.Size(106, 22)
        Me.平面ToolStripMenuItem.Text = "平面"
        '
        '卫星ToolStripMenuItem
        '
        Me.卫星ToolStripMenuItem.Name = "卫星ToolStripMenuItem"
        Me.卫星ToolStripMenuItem.Size = New System.Drawing.Size(106, 22)
        Me.卫星ToolStripMenuItem.Text = "卫星"
        '
        '地形图ToolStripMenuItem
        '
        Me.地形图ToolStripMenuItem.Name = "地形图ToolStripMenuItem"
        Me.地形图ToolStripMenuItem.Size = New System.Drawing.Size(106, 22)
        Me.地形图ToolStripMenuItem.Text = "地形图"
        '
        'TabControlBottom
        '
        Me.TabControlBottom.Controls.Add(Me.ClassMyTabPageMonitor)
        Me.TabControlBottom.Controls.Add(Me.ClassMyTabPageRecMsg)
        Me.TabControlBottom.Controls.Add(Me.TabPageAlert)
        Me.TabControlBottom.Controls.Add(Me.ClassMyTabPageCmdLogList)
        Me.TabControlBottom.Controls.Add(Me.ClassMyTabPageSystemLog)
        Me.TabControlBottom.Controls.Add(Me.ClassMyTabPageFocusOne)
        Me.TabControlBottom.Controls.Add(Me.ClassMyTabPageBaoYang)
        Me.TabControlBottom.Controls.Add(Me.ClassMyTabPageOffLine)
        Me.TabControlBottom.Controls.Add(Me.ClassMyTabPageDriverWork)
        Me.TabControlBottom.Controls.Add(Me.ClassMyTabPageOfflineReport)
        Me.TabControlBottom.Controls.Add(Me.ClassMyTabPageManualPos)
        Me.TabControlBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlBottom.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControlBottom.ForeColor = System.Drawing.Color.Black
        Me.TabControlBottom.Location = New System.Drawing.Point(0, 0)
        Me.TabControlBottom.Margin = New System.Windows.Forms.Padding(2)
        Me.TabControlBottom.Name = "TabControlBottom"
        Me.TabControlBottom.SelectedIndex = 0
        Me.TabControlBottom.Size = New System.Drawing.Size(1125, 187)
        Me.TabControlBottom.TabIndex = 6
        Me.TabControlBottom.Text = "TabControl"
        '
        'ClassMyTabPageMonitor
        '
        Me.ClassMyTabPageMonitor.Controls.Add(Me.Panel1)
        Me.ClassMyTabPageMonitor.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageMonitor.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageMonitor.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageMonitor.Name = "ClassMyTabPageMonitor"
        Me.ClassMyTabPageMonitor.Size = New System.Drawing.Size(1123, 167)
        Me.ClassMyTabPageMonitor.TabIndex = 0
        Me.ClassMyTabPageMonitor.Text = "实时监控"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.TableLayoutPanelMonitor)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel1.Size = New System.Drawing.Size(1123, 167)
        Me.Panel1.TabIndex = 1
        '
        'TableLayoutPanelMonitor
        '
        Me.TableLayoutPanelMonitor.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelMonitor.ColumnCount = 1
        Me.TableLayoutPanelMonitor.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMonitor.Controls.Add(Me.GroupBoxMonitor, 0, 0)
        Me.TableLayoutPanelMonitor.Controls.Add(Me.DataGridViewDisp, 0, 1)
        Me.TableLayoutPanelMonitor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelMonitor.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanelMonitor.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanelMonitor.Name = "TableLayoutPanelMonitor"
        Me.TableLayoutPanelMonitor.RowCount = 2
        Me.TableLayoutPanelMonitor.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanelMonitor.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMonitor.Size = New System.Drawing.Size(1121, 165)
        Me.TableLayoutPanelMonitor.TabIndex = 1
        '
        'GroupBoxMonitor
        '
        Me.GroupBoxMonitor.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxMonitor.BackgroundImage = CType(resources.GetObject("GroupBoxMonitor.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxMonitor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxMonitor.Controls.Add(Me.CheckBoxAutoSort)
        Me.GroupBoxMonitor.Controls.Add(Me.CheckBoxShowPopupPhoto)
        Me.GroupBoxMonitor.Controls.Add(Me.ComboBoxSearchVehicle)
        Me.GroupBoxMonitor.Controls.Add(Me.LabelVehicleGroup)
        Me.GroupBoxMonitor.Controls.Add(Me.LabelViewSelect)
        Me.GroupBoxMonitor.Controls.Add(Me.ComboBoxGroup)
        Me.GroupBoxMonitor.Controls.Add(Me.CheckBoxCheckAll)
        Me.GroupBoxMonitor.Controls.Add(Me.ComboBoxVehicleList)
        Me.GroupBoxMonitor.Controls.Add(Me.ComboBoxViewList)
        Me.GroupBoxMonitor.Controls.Add(Me.LabelVehicle)
        Me.GroupBoxMonitor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxMonitor.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxMonitor.Location = New System.Drawing.Point(0, 2)
        Me.GroupBoxMonitor.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.GroupBoxMonitor.Name = "GroupBoxMonitor"
        Me.GroupBoxMonitor.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.GroupBoxMonitor.Size = New System.Drawing.Size(1121, 25)
        Me.GroupBoxMonitor.TabIndex = 2
        Me.GroupBoxMonitor.TabStop = False
        '
        'CheckBoxShowPopupPhoto
        '
        Me.CheckBoxShowPopupPhoto.AutoSize = True
        Me.CheckBoxShowPopupPhoto.Location = New System.Drawing.Point(668, 4)
        Me.CheckBoxShowPopupPhoto.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxShowPopupPhoto.Name = "CheckBoxShowPopupPhoto"
        Me.CheckBoxShowPopupPhoto.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxShowPopupPhoto.TabIndex = 15
        Me.CheckBoxShowPopupPhoto.Text = "弹出照片"
        Me.CheckBoxShowPopupPhoto.UseVisualStyleBackColor = True
        '
        'ComboBoxSearchVehicle
        '
        Me.ComboBoxSearchVehicle.FormattingEnabled = True
        Me.ComboBoxSearchVehicle.ItemHeight = 12
        Me.ComboBoxSearchVehicle.Location = New System.Drawing.Point(328, 3)
        Me.ComboBoxSearchVehicle.Name = "ComboBoxSearchVehicle"
        Me.ComboBoxSearchVehicle.Size = New System.Drawing.Size(121, 20)
        Me.ComboBoxSearchVehicle.TabIndex = 14
        '
        'LabelVehicleGroup
        '
        Me.LabelVehicleGroup.AutoSize = True
        Me.LabelVehicleGroup.BackColor = System.Drawing.Color.Transparent
        Me.LabelVehicleGroup.Location = New System.Drawing.Point(3, 5)
        Me.LabelVehicleGroup.Name = "LabelVehicleGroup"
        Me.LabelVehicleGroup.Size = New System.Drawing.Size(41, 12)
        Me.LabelVehicleGroup.TabIndex = 3
        Me.LabelVehicleGroup.Text = "分组："
        '
        'LabelViewSelect
        '
        Me.LabelViewSelect.AutoSize = True
        Me.LabelViewSelect.BackColor = System.Drawing.Color.Transparent
        Me.LabelViewSelect.Location = New System.Drawing.Point(496, 7)
        Me.LabelViewSelect.Name = "LabelViewSelect"
        Me.LabelViewSelect.Size = New System.Drawing.Size(65, 12)
        Me.LabelViewSelect.TabIndex = 13
        Me.LabelViewSelect.Text = "视图选择："
        '
        'CheckBoxCheckAll
        '
        Me.CheckBoxCheckAll.AutoSize = True
        Me.CheckBoxCheckAll.Location = New System.Drawing.Point(454, 6)
        Me.CheckBoxCheckAll.Name = "CheckBoxCheckAll"
        Me.CheckBoxCheckAll.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxCheckAll.TabIndex = 12
        Me.CheckBoxCheckAll.Text = "全选"
        '
        'LabelVehicle
        '
        Me.LabelVehicle.AutoSize = True
        Me.LabelVehicle.BackColor = System.Drawing.Color.Transparent
        Me.LabelVehicle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelVehicle.Location = New System.Drawing.Point(156, 4)
        Me.LabelVehicle.Name = "LabelVehicle"
        Me.LabelVehicle.Size = New System.Drawing.Size(55, 14)
        Me.LabelVehicle.TabIndex = 4
        Me.LabelVehicle.Text = "终端号："
        '
        'DataGridViewDisp
        '
        Me.DataGridViewDisp.AllowUserToAddRows = False
        Me.DataGridViewDisp.AllowUserToDeleteRows = False
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.AliceBlue
        Me.DataGridViewDisp.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridViewDisp.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridViewDisp.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle9.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewDisp.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridViewDisp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewDisp.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColRecNow, Me.ColGroupName, Me.colVehicleName, Me.colVehicleSpeed, Me.colAngle, Me.ColAreaName, Me.colInterval, Me.colDate, Me.colIsValide, Me.colIsOnline, Me.ColumnIsLoadOn, Me.ColumnIsPowerOn, Me.ColumnWeight, Me.ColumnOther, Me.colLongtitude, Me.colLatitude, Me.ColumnTerminalID, Me.ColumnMemo})
        Me.DataGridViewDisp.ContextMenuStrip = Me.ContextMenuStripPosition
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle10.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewDisp.DefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridViewDisp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewDisp.EnableHeadersVisualStyles = False
        Me.DataGridViewDisp.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewDisp.Location = New System.Drawing.Point(2, 29)
        Me.DataGridViewDisp.Margin = New System.Windows.Forms.Padding(2)
        Me.DataGridViewDisp.MultiSelect = False
        Me.DataGridViewDisp.Name = "DataGridViewDisp"
        Me.DataGridViewDisp.ReadOnly = True
        Me.DataGridViewDisp.RowTemplate.Height = 27
        Me.DataGridViewDisp.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewDisp.Size = New System.Drawing.Size(1117, 134)
        Me.DataGridViewDisp.TabIndex = 3
        '
        'ClassMyTabPageRecMsg
        '
        Me.ClassMyTabPageRecMsg.Controls.Add(Me.Panel2)
        Me.ClassMyTabPageRecMsg.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageRecMsg.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageRecMsg.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageRecMsg.Name = "ClassMyTabPageRecMsg"
        Me.ClassMyTabPageRecMsg.Size = New System.Drawing.Size(1123, 167)
        Me.ClassMyTabPageRecMsg.TabIndex = 10
        Me.ClassMyTabPageRecMsg.Text = "收到信息"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.TableLayoutPanelMessage)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel2.Size = New System.Drawing.Size(1123, 167)
        Me.Panel2.TabIndex = 2
        '
        'TableLayoutPanelMessage
        '
        Me.TableLayoutPanelMessage.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelMessage.ColumnCount = 1
        Me.TableLayoutPanelMessage.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMessage.Controls.Add(Me.GroupBox2, 0, 0)
        Me.TableLayoutPanelMessage.Controls.Add(Me.DataGridViewMsgList, 0, 1)
        Me.TableLayoutPanelMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelMessage.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanelMessage.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanelMessage.Name = "TableLayoutPanelMessage"
        Me.TableLayoutPanelMessage.RowCount = 2
        Me.TableLayoutPanelMessage.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanelMessage.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMessage.Size = New System.Drawing.Size(1121, 165)
        Me.TableLayoutPanelMessage.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.BackgroundImage = CType(resources.GetObject("GroupBox2.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBox2.Controls.Add(Me.ButtonMsgDownload)
        Me.GroupBox2.Controls.Add(Me.UserControlDateTimePickerMsg)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.ForeColor = System.Drawing.Color.Black
        Me.GroupBox2.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(1117, 28)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        '
        'ButtonMsgDownload
        '
        Me.ButtonMsgDownload.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMsgDownload.BackColor = System.Drawing.Color.Transparent
        Me.ButtonMsgDownload.BackgroundImage = CType(resources.GetObject("ButtonMsgDownload.BackgroundImage"), System.Drawing.Image)
        Me.ButtonMsgDownload.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonMsgDownload.FlatAppearance.BorderSize = 0
        Me.ButtonMsgDownload.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonMsgDownload.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonMsgDownload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMsgDownload.ForeColor = System.Drawing.Color.Black
        Me.ButtonMsgDownload.Location = New System.Drawing.Point(464, 2)
        Me.ButtonMsgDownload.Name = "ButtonMsgDownload"
        Me.ButtonMsgDownload.Size = New System.Drawing.Size(68, 24)
        Me.ButtonMsgDownload.TabIndex = 4
        Me.ButtonMsgDownload.Text = "下载"
        Me.ButtonMsgDownload.UseVisualStyleBackColor = False
        '
        'UserControlDateTimePickerMsg
        '
        Me.UserControlDateTimePickerMsg.EndTime = New Date(2017, 5, 5, 23, 59, 59, 0)
        Me.UserControlDateTimePickerMsg.EndTimeString = "到2017年05月05日23时59分结束"
        Me.UserControlDateTimePickerMsg.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDateTimePickerMsg.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerMsg.Name = "UserControlDateTimePickerMsg"
        Me.UserControlDateTimePickerMsg.ReportTotalString = "报表时间为：2017年05月05日，报表数据从2017年05月05日00时00分开始到2017年05月05日23时59分结" &
    "束"
        Me.UserControlDateTimePickerMsg.Size = New System.Drawing.Size(460, 32)
        Me.UserControlDateTimePickerMsg.StartTime = New Date(2017, 5, 5, 0, 0, 1, 0)
        Me.UserControlDateTimePickerMsg.StartTimeString = "从2017年05月05日00时00分开始"
        Me.UserControlDateTimePickerMsg.TabIndex = 5
        '
        'DataGridViewMsgList
        '
        Me.DataGridViewMsgList.AllowUserToAddRows = False
        Me.DataGridViewMsgList.AllowUserToDeleteRows = False
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.AliceBlue
        Me.DataGridViewMsgList.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle11
        Me.DataGridViewMsgList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle12.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewMsgList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.DataGridViewMsgList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewMsgList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnVehicleNo, Me.ColumnMsgContent, Me.ColumnRecTime})
    End Sub

End Class
