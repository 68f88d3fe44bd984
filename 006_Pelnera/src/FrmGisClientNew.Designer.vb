Partial Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ContextMenuStripMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemPan = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemArrow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemEntireMap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemPassHere = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemSearchVehicle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemClearCar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemClrTmpLyr = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemCmdMore = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清除地图缓存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripPosition = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemSendMsg = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemTakePhoto = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemCutOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemNotCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemTrAckTotal = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemTrAckDo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemTrAckCancel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemListen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemListenQuery = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemListenStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemAlert = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemCancelAlert = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemOverSpeed = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemPosition = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemLastPosition = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemTrAck = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemVehicleNO = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFocusOne = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemSetInterval = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.附加物管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemModifyPointName = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemModifyRouteName = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemModifyRegionName = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHidePoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHideRoute = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHideRegion = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHideOtherPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHideOtherRoute = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHideOtherRegion = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDisplayAllPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDisplayAllRoute = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDisplayAllRegion = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHideAllPoints = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHideAllRouts = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHideAllRegions = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemMoreCmd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3GMonitor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemExportMonitorInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出为EXCELToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出为文本ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.单窗口监控ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.调试ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.ToolTipInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.CheckBoxAutoSort = New System.Windows.Forms.CheckBox()
        Me.DataGridViewFocusOne = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TimerFlash = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStripCommon = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemClearContent = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存信息ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存为EXCELToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存为文本ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NotifyIconGis = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.TimerResort = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTipNormal = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabelLinkStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelJingWei = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelDistance = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelOnline = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelLoadOn = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelBiLi = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelAlert = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelTrAck = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripDropDownButtonMessage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ComboBoxGroup = New System.Windows.Forms.ComboBox()
        Me.ComboBoxVehicleList = New System.Windows.Forms.ComboBox()
        Me.ComboBoxViewList = New System.Windows.Forms.ComboBox()
        Me.PanelEx1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.TableLayoutPanelMain = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.SplitContainer1 = New WindowsControlLibrary.MyControls.YSplitContainer()
        Me.GMapMain = New GMap.NET.WindowsForms.GMapControl()
        Me.ToolStripGisMonitor = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonPan = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonArrow = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonAddLine = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonAddPoint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonAddZone = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonHideRegion = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonHideLine = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonAlertPoint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDistance = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonSelectTool = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonFullMap = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonExportMap = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonSaveCurrView = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonPrintMap = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonSearchRect = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonFullScreen = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripTextBoxSearch = New System.Windows.Forms.ToolStripComboBox()
        Me.ButtonItemSearchPoint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabelMapName = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripDropDownButtonMapSelect = New System.Windows.Forms.ToolStripDropDownButton()
        Me.GoogleMapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripTextBoxGoogleMap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripTextBoxGoogleSat = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripTextBoxGoogleHybrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripTextBoxGoogleMapChina = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemGoogleMapChinaHybrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.Google地形图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemYahoo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemYahooMap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemYahooSat = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemYahooMapHybrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.Yahoo中国ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemBing = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemBingMap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemBingSat = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemBingHybrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemGaoDe = New System.Windows.Forms.ToolStripMenuItem()
        Me.GaoDeMapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GaoDeSateMapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MapABCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.天地图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.道路图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.卫星图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.百度ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArcGisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QQToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.平面ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.卫星ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.地形图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControlBottom = New WindowsControlLibrary.MyControls.YTabControl()
        Me.ClassMyTabPageMonitor = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.TableLayoutPanelMonitor = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.GroupBoxMonitor = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.CheckBoxShowPopupPhoto = New System.Windows.Forms.CheckBox()
        Me.ComboBoxSearchVehicle = New System.Windows.Forms.ComboBox()
        Me.LabelVehicleGroup = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelViewSelect = New WindowsControlLibrary.MyControls.YLabel()
        Me.CheckBoxCheckAll = New System.Windows.Forms.CheckBox()
        Me.LabelVehicle = New WindowsControlLibrary.MyControls.YLabel()
        Me.DataGridViewDisp = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ClassMyTabPageRecMsg = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel2 = New WindowsControlLibrary.MyControls.YPanel()
        Me.TableLayoutPanelMessage = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.GroupBox2 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ButtonMsgDownload = New WindowsControlLibrary.MyControls.YNButton()
        Me.UserControlDateTimePickerMsg = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.DataGridViewMsgList = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ColumnVehicleNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnMsgContent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnRecTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPageAlert = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel3 = New WindowsControlLibrary.MyControls.YPanel()
        Me.TableLayoutPanelAlert = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.DataGridViewAlertMsg = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ColumnVehicleNOAlert = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAlertInfo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAlertTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnLongtitude = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnLatitude = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAlertIsBatched = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColumnAlertWhoBatch = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAlertBatchDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAlertBatchDetails = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAlertCsn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnWhyAlert = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAlertBatch = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.GroupBox3 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.CheckBoxShowAlertBox = New System.Windows.Forms.CheckBox()
        Me.LabelOverSpeed = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelZoneOut = New WindowsControlLibrary.MyControls.YLabel()
        Me.ButtonAlertMsgDownload = New WindowsControlLibrary.MyControls.YNButton()
        Me.LabelLowSpeed = New WindowsControlLibrary.MyControls.YLabel()
        Me.UserControlDateTimePickerAlertMsg = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.LabelCutOff = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelPathAway = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelLongTimeStop = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelPilaojiashi = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelZoneIn = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageCmdLogList = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel4 = New WindowsControlLibrary.MyControls.YPanel()
        Me.TableLayoutPanelCmdLog = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.DataGridViewCmdLogList = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ColumnLogTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnLogContent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox4 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.CheckBoxShowPhotoDetails = New System.Windows.Forms.CheckBox()
        Me.ButtonOprLogDownLoad = New WindowsControlLibrary.MyControls.YNButton()
        Me.UserControlDateTimePickerCmdOpr = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.ClassMyTabPageSystemLog = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel5 = New WindowsControlLibrary.MyControls.YPanel()
        Me.DataGridViewSystemLog = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ColumnTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOperateContent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClassMyTabPageFocusOne = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel6 = New WindowsControlLibrary.MyControls.YPanel()
        Me.ClassMyTabPageBaoYang = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel7 = New WindowsControlLibrary.MyControls.YPanel()
        Me.DataGridViewBaoYang = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ColumnVno = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDistanceTips = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnBatchTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnIsBatch = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColumnBatchCmd = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ColumnDistance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClassMyTabPageOffLine = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel8 = New WindowsControlLibrary.MyControls.YPanel()
        Me.TableLayoutPanelOffLine = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.DataGridViewOffline = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ColumnOfflineVno = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOfflineContent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOfflineDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOfflineReportVno = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOfflineReportContent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOfflineReportDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnWhyOffline = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnIsBatched = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColumnCsn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnBatchDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnBatchDetails = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOfflineBatch = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.PanelDate = New WindowsControlLibrary.MyControls.YPanel()
        Me.CheckBoxOfflineBatched = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOffLineInfo = New System.Windows.Forms.CheckBox()
        Me.ButtonDownLoad = New WindowsControlLibrary.MyControls.YNButton()
        Me.UserControlDateTimePickerOffLine = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.ClassMyTabPageDriverWork = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel9 = New WindowsControlLibrary.MyControls.YPanel()
        Me.SplitContainerDriverWork = New WindowsControlLibrary.MyControls.YSplitContainer()
        Me.YGroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.UserControlDateTimePickerDriverWork = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.ButtonDownloadDriverWorkLog = New WindowsControlLibrary.MyControls.YNButton()
        Me.DataGridViewDriverWorkLog = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ColumnDWLVehicleNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDWLDriver = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDWLDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDWLLogState = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClassMyTabPageOfflineReport = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel10 = New WindowsControlLibrary.MyControls.YPanel()
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.YGroupBox2 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.UserControlDateTimePickerOfflineReport = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.ButtonOfflineReport = New WindowsControlLibrary.MyControls.YNButton()
        Me.DataGridViewOfflineReport = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ClassMyTabPageManualPos = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel11 = New WindowsControlLibrary.MyControls.YPanel()
        Me.YGroupBox3 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.LabelLng = New WindowsControlLibrary.MyControls.YLabel()
        Me.ButtonManualSearch = New WindowsControlLibrary.MyControls.YNButton()
        Me.LabelLat = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelRetAddr = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxLat = New System.Windows.Forms.TextBox()
        Me.TextBoxLng = New System.Windows.Forms.TextBox()
        Me.SplitContainer4 = New WindowsControlLibrary.MyControls.YSplitContainer()
        Me.ColRecNow = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColGroupName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVehicleName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVehicleSpeed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAngle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColAreaName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colInterval = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIsValide = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIsOnline = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnIsLoadOn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnIsPowerOn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnWeight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOther = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLongtitude = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLatitude = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTerminalID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnMemo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStripMain.SuspendLayout()
        Me.ContextMenuStripPosition.SuspendLayout()
        CType(Me.DataGridViewFocusOne, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripCommon.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.TableLayoutPanelMain.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ToolStripGisMonitor.SuspendLayout()
        Me.TabControlBottom.SuspendLayout()
        Me.ClassMyTabPageMonitor.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanelMonitor.SuspendLayout()
        Me.GroupBoxMonitor.SuspendLayout()
        CType(Me.DataGridViewDisp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPageRecMsg.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanelMessage.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DataGridViewMsgList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageAlert.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TableLayoutPanelAlert.SuspendLayout()
        CType(Me.DataGridViewAlertMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.ClassMyTabPageCmdLogList.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TableLayoutPanelCmdLog.SuspendLayout()
        CType(Me.DataGridViewCmdLogList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.ClassMyTabPageSystemLog.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.DataGridViewSystemLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPageFocusOne.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.ClassMyTabPageBaoYang.SuspendLayout()
        Me.Panel7.SuspendLayout()
        CType(Me.DataGridViewBaoYang, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPageOffLine.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.TableLayoutPanelOffLine.SuspendLayout()
        CType(Me.DataGridViewOffline, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelDate.SuspendLayout()
        Me.ClassMyTabPageDriverWork.SuspendLayout()
        Me.Panel9.SuspendLayout()
        CType(Me.SplitContainerDriverWork, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerDriverWork.Panel1.SuspendLayout()
        Me.SplitContainerDriverWork.Panel2.SuspendLayout()
        Me.SplitContainerDriverWork.SuspendLayout()
        Me.YGroupBox1.SuspendLayout()
        CType(Me.DataGridViewDriverWorkLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPageOfflineReport.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.YGroupBox2.SuspendLayout()
        CType(Me.DataGridViewOfflineReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPageManualPos.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.YGroupBox3.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStripMain
        '
        Me.ContextMenuStripMain.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ContextMenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemZoomIn, Me.ToolStripMenuItemZoomOut, Me.ToolStripMenuItemPan, Me.ToolStripMenuItemArrow, Me.ToolStripSeparator5, Me.ToolStripMenuItemEntireMap, Me.ToolStripSeparator6, Me.ToolStripMenuItemPassHere, Me.ToolStripMenuItemSearchVehicle, Me.ToolStripSeparator7, Me.ToolStripMenuItemDelete, Me.ToolStripMenuItemClearCar, Me.ToolStripMenuItem2, Me.ToolStripMenuItemClrTmpLyr, Me.ToolStripSeparator9, Me.ToolStripMenuItemCmdMore, Me.ToolStripSeparator12, Me.ShowDetailsToolStripMenuItem, Me.清除地图缓存ToolStripMenuItem})
        Me.ContextMenuStripMain.Name = "ContextMenuStripMain"
        Me.ContextMenuStripMain.Size = New System.Drawing.Size(143, 342)
        Me.ContextMenuStripMain.Text = "快捷菜单"
        '
        'ToolStripMenuItemZoomIn
        '
        Me.ToolStripMenuItemZoomIn.Name = "ToolStripMenuItemZoomIn"
        Me.ToolStripMenuItemZoomIn.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemZoomIn.Text = "放大"
        '
        'ToolStripMenuItemZoomOut
        '
        Me.ToolStripMenuItemZoomOut.Name = "ToolStripMenuItemZoomOut"
        Me.ToolStripMenuItemZoomOut.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemZoomOut.Text = "缩小"
        '
        'ToolStripMenuItemPan
        '
        Me.ToolStripMenuItemPan.Name = "ToolStripMenuItemPan"
        Me.ToolStripMenuItemPan.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemPan.Text = "平移"
        '
        'ToolStripMenuItemArrow
        '
        Me.ToolStripMenuItemArrow.Name = "ToolStripMenuItemArrow"
        Me.ToolStripMenuItemArrow.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemArrow.Text = "箭头"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(139, 6)
        '
        'ToolStripMenuItemEntireMap
        '
        Me.ToolStripMenuItemEntireMap.Name = "ToolStripMenuItemEntireMap"
        Me.ToolStripMenuItemEntireMap.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemEntireMap.Text = "显示全图"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(139, 6)
        '
        'ToolStripMenuItemPassHere
        '
        Me.ToolStripMenuItemPassHere.Name = "ToolStripMenuItemPassHere"
        Me.ToolStripMenuItemPassHere.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemPassHere.Text = "路线查车"
        '
        'ToolStripMenuItemSearchVehicle
        '
        Me.ToolStripMenuItemSearchVehicle.Name = "ToolStripMenuItemSearchVehicle"
        Me.ToolStripMenuItemSearchVehicle.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemSearchVehicle.Text = "区域查车"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(139, 6)
        '
        'ToolStripMenuItemDelete
        '
        Me.ToolStripMenuItemDelete.Name = "ToolStripMenuItemDelete"
        Me.ToolStripMenuItemDelete.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemDelete.Text = "删除"
        '
        'ToolStripMenuItemClearCar
        '
        Me.ToolStripMenuItemClearCar.Name = "ToolStripMenuItemClearCar"
        Me.ToolStripMenuItemClearCar.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemClearCar.Text = "清空所有车"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItem2.Text = "刷新所有定位"
        '
        'ToolStripMenuItemClrTmpLyr
        '
        Me.ToolStripMenuItemClrTmpLyr.Name = "ToolStripMenuItemClrTmpLyr"
        Me.ToolStripMenuItemClrTmpLyr.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemClrTmpLyr.Text = "清除临时图层"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(139, 6)
        '
        'ToolStripMenuItemCmdMore
        '
        Me.ToolStripMenuItemCmdMore.Name = "ToolStripMenuItemCmdMore"
        Me.ToolStripMenuItemCmdMore.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemCmdMore.Text = "更多命令"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(139, 6)
        '
        'ShowDetailsToolStripMenuItem
        '
        Me.ShowDetailsToolStripMenuItem.Name = "ShowDetailsToolStripMenuItem"
        Me.ShowDetailsToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.ShowDetailsToolStripMenuItem.Text = "隐藏详细信息"
        '
        '清除地图缓存ToolStripMenuItem
        '
        Me.清除地图缓存ToolStripMenuItem.Name = "清除地图缓存ToolStripMenuItem"
        Me.清除地图缓存ToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.清除地图缓存ToolStripMenuItem.Text = "清除地图缓存"
        '
        'ContextMenuStripPosition
        '
        Me.ContextMenuStripPosition.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemSendMsg, Me.ToolStripMenuItemTakePhoto, Me.ToolStripMenuItemCut, Me.ToolStripMenuItemTrAckTotal, Me.ToolStripMenuItemListen, Me.ToolStripMenuItemAlert, Me.ToolStripSeparator10, Me.ToolStripMenuItemPosition, Me.ToolStripMenuItemLastPosition, Me.ToolStripMenuItem1, Me.ToolStripMenuItemTrAck, Me.ToolStripMenuItemVehicleNO, Me.ToolStripMenuItemFocusOne, Me.ToolStripMenuItemSetInterval, Me.ToolStripSeparator8, Me.附加物管理ToolStripMenuItem, Me.ToolStripMenuItemMoreCmd, Me.ToolStripMenuItem3GMonitor, Me.ToolStripMenuItemExportMonitorInfo, Me.单窗口监控ToolStripMenuItem, Me.调试ToolStripMenuItem})
        Me.ContextMenuStripPosition.Name = "ContextMenuStripPosition"
        Me.ContextMenuStripPosition.Size = New System.Drawing.Size(143, 434)
        '
        'ToolStripMenuItemSendMsg
        '
        Me.ToolStripMenuItemSendMsg.Name = "ToolStripMenuItemSendMsg"
        Me.ToolStripMenuItemSendMsg.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemSendMsg.Text = "发送信息"
        '
        'ToolStripMenuItemTakePhoto
        '
        Me.ToolStripMenuItemTakePhoto.Name = "ToolStripMenuItemTakePhoto"
        Me.ToolStripMenuItemTakePhoto.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemTakePhoto.Text = "拍照"
        '
        'ToolStripMenuItemCut
        '
        Me.ToolStripMenuItemCut.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemCutOff, Me.ToolStripMenuItemNotCut})
        Me.ToolStripMenuItemCut.Name = "ToolStripMenuItemCut"
        Me.ToolStripMenuItemCut.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemCut.Text = "断电"
        '
        'ToolStripMenuItemCutOff
        '
        Me.ToolStripMenuItemCutOff.Name = "ToolStripMenuItemCutOff"
        Me.ToolStripMenuItemCutOff.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemCutOff.Text = "断油断电"
        '
        'ToolStripMenuItemNotCut
        '
        Me.ToolStripMenuItemNotCut.Name = "ToolStripMenuItemNotCut"
        Me.ToolStripMenuItemNotCut.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemNotCut.Text = "通油通电"
        '
        'ToolStripMenuItemTrAckTotal
        '
        Me.ToolStripMenuItemTrAckTotal.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemTrAckDo, Me.ToolStripMenuItemTrAckCancel})
        Me.ToolStripMenuItemTrAckTotal.Name = "ToolStripMenuItemTrAckTotal"
        Me.ToolStripMenuItemTrAckTotal.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemTrAckTotal.Text = "跟踪"
        '
        'ToolStripMenuItemTrAckDo
        '
        Me.ToolStripMenuItemTrAckDo.Name = "ToolStripMenuItemTrAckDo"
        Me.ToolStripMenuItemTrAckDo.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemTrAckDo.Text = "跟踪"
        '
        'ToolStripMenuItemTrAckCancel
        '
        Me.ToolStripMenuItemTrAckCancel.Name = "ToolStripMenuItemTrAckCancel"
        Me.ToolStripMenuItemTrAckCancel.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemTrAckCancel.Text = "取消跟踪"
        '
        'ToolStripMenuItemListen
        '
        Me.ToolStripMenuItemListen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemListenQuery, Me.ToolStripMenuItemListenStart})
        Me.ToolStripMenuItemListen.Name = "ToolStripMenuItemListen"
        Me.ToolStripMenuItemListen.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemListen.Text = "监听"
        '
        'ToolStripMenuItemListenQuery
        '
        Me.ToolStripMenuItemListenQuery.Name = "ToolStripMenuItemListenQuery"
        Me.ToolStripMenuItemListenQuery.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemListenQuery.Text = "查询监听"
        '
        'ToolStripMenuItemListenStart
        '
        Me.ToolStripMenuItemListenStart.Name = "ToolStripMenuItemListenStart"
        Me.ToolStripMenuItemListenStart.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemListenStart.Text = "开始监听"
        '
        'ToolStripMenuItemAlert
        '
        Me.ToolStripMenuItemAlert.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemCancelAlert, Me.ToolStripMenuItemOverSpeed})
        Me.ToolStripMenuItemAlert.Name = "ToolStripMenuItemAlert"
        Me.ToolStripMenuItemAlert.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemAlert.Text = "报警"
        '
        'ToolStripMenuItemCancelAlert
        '
        Me.ToolStripMenuItemCancelAlert.Name = "ToolStripMenuItemCancelAlert"
        Me.ToolStripMenuItemCancelAlert.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemCancelAlert.Text = "取消报警"
        '
        'ToolStripMenuItemOverSpeed
        '
        Me.ToolStripMenuItemOverSpeed.Name = "ToolStripMenuItemOverSpeed"
        Me.ToolStripMenuItemOverSpeed.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItemOverSpeed.Text = "超速报警"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(139, 6)
        '
        'ToolStripMenuItemPosition
        '
        Me.ToolStripMenuItemPosition.Name = "ToolStripMenuItemPosition"
        Me.ToolStripMenuItemPosition.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemPosition.Text = "点名"
        '
        'ToolStripMenuItemLastPosition
        '
        Me.ToolStripMenuItemLastPosition.Name = "ToolStripMenuItemLastPosition"
        Me.ToolStripMenuItemLastPosition.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemLastPosition.Text = "最新定位"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItem1.Text = "刷新所有定位"
        '
        'ToolStripMenuItemTrAck
        '
        Me.ToolStripMenuItemTrAck.Name = "ToolStripMenuItemTrAck"
        Me.ToolStripMenuItemTrAck.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemTrAck.Text = "轨迹回放"
        '
        'ToolStripMenuItemVehicleNO
        '
        Me.ToolStripMenuItemVehicleNO.Name = "ToolStripMenuItemVehicleNO"
        Me.ToolStripMenuItemVehicleNO.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemVehicleNO.Text = "车辆信息管理"
        '
        'ToolStripMenuItemFocusOne
        '
        Me.ToolStripMenuItemFocusOne.Name = "ToolStripMenuItemFocusOne"
        Me.ToolStripMenuItemFocusOne.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemFocusOne.Text = "集中显示"
        '
        'ToolStripMenuItemSetInterval
        '
        Me.ToolStripMenuItemSetInterval.Name = "ToolStripMenuItemSetInterval"
        Me.ToolStripMenuItemSetInterval.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemSetInterval.Text = "设置定位间隔"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(139, 6)
        '
        '附加物管理ToolStripMenuItem
        '
        Me.附加物管理ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemModifyPointName, Me.ToolStripMenuItemModifyRouteName, Me.ToolStripMenuItemModifyRegionName, Me.ToolStripMenuItemHidePoint, Me.ToolStripMenuItemHideRoute, Me.ToolStripMenuItemHideRegion, Me.ToolStripMenuItemHideOtherPoint, Me.ToolStripMenuItemHideOtherRoute, Me.ToolStripMenuItemHideOtherRegion, Me.ToolStripMenuItem3})
        Me.附加物管理ToolStripMenuItem.Name = "附加物管理ToolStripMenuItem"
        Me.附加物管理ToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.附加物管理ToolStripMenuItem.Text = "附加物管理"
        '
        'ToolStripMenuItemModifyPointName
        '
        Me.ToolStripMenuItemModifyPointName.Enabled = False
        Me.ToolStripMenuItemModifyPointName.Name = "ToolStripMenuItemModifyPointName"
        Me.ToolStripMenuItemModifyPointName.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemModifyPointName.Text = "修改点名称"
        '
        'ToolStripMenuItemModifyRouteName
        '
        Me.ToolStripMenuItemModifyRouteName.Enabled = False
        Me.ToolStripMenuItemModifyRouteName.Name = "ToolStripMenuItemModifyRouteName"
        Me.ToolStripMenuItemModifyRouteName.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemModifyRouteName.Text = "修改线名称"
        '
        'ToolStripMenuItemModifyRegionName
        '
        Me.ToolStripMenuItemModifyRegionName.Enabled = False
        Me.ToolStripMenuItemModifyRegionName.Name = "ToolStripMenuItemModifyRegionName"
        Me.ToolStripMenuItemModifyRegionName.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemModifyRegionName.Text = "修改区域名称"
        '
        'ToolStripMenuItemHidePoint
        '
        Me.ToolStripMenuItemHidePoint.Enabled = False
        Me.ToolStripMenuItemHidePoint.Name = "ToolStripMenuItemHidePoint"
        Me.ToolStripMenuItemHidePoint.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemHidePoint.Text = "隐藏点"
        '
        'ToolStripMenuItemHideRoute
        '
        Me.ToolStripMenuItemHideRoute.Enabled = False
        Me.ToolStripMenuItemHideRoute.Name = "ToolStripMenuItemHideRoute"
        Me.ToolStripMenuItemHideRoute.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemHideRoute.Text = "隐藏线"
        '
        'ToolStripMenuItemHideRegion
        '
        Me.ToolStripMenuItemHideRegion.Enabled = False
        Me.ToolStripMenuItemHideRegion.Name = "ToolStripMenuItemHideRegion"
        Me.ToolStripMenuItemHideRegion.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemHideRegion.Text = "隐藏区域"
        '
        'ToolStripMenuItemHideOtherPoint
        '
        Me.ToolStripMenuItemHideOtherPoint.Enabled = False
        Me.ToolStripMenuItemHideOtherPoint.Name = "ToolStripMenuItemHideOtherPoint"
        Me.ToolStripMenuItemHideOtherPoint.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemHideOtherPoint.Text = "隐藏其它点"
        '
        'ToolStripMenuItemHideOtherRoute
        '
        Me.ToolStripMenuItemHideOtherRoute.Enabled = False
        Me.ToolStripMenuItemHideOtherRoute.Name = "ToolStripMenuItemHideOtherRoute"
        Me.ToolStripMenuItemHideOtherRoute.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemHideOtherRoute.Text = "隐藏其它线"
        '
        'ToolStripMenuItemHideOtherRegion
        '
        Me.ToolStripMenuItemHideOtherRegion.Enabled = False
        Me.ToolStripMenuItemHideOtherRegion.Name = "ToolStripMenuItemHideOtherRegion"
        Me.ToolStripMenuItemHideOtherRegion.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemHideOtherRegion.Text = "隐藏其它区域"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemDisplayAllPoint, Me.ToolStripMenuItemDisplayAllRoute, Me.ToolStripMenuItemDisplayAllRegion, Me.ToolStripMenuItemHideAllPoints, Me.ToolStripMenuItemHideAllRouts, Me.ToolStripMenuItemHideAllRegions})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItem3.Text = "显示"
        '
        'ToolStripMenuItemDisplayAllPoint
        '
        Me.ToolStripMenuItemDisplayAllPoint.Name = "ToolStripMenuItemDisplayAllPoint"
        Me.ToolStripMenuItemDisplayAllPoint.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemDisplayAllPoint.Text = "显示所有点"
        '
        'ToolStripMenuItemDisplayAllRoute
        '
        Me.ToolStripMenuItemDisplayAllRoute.Name = "ToolStripMenuItemDisplayAllRoute"
        Me.ToolStripMenuItemDisplayAllRoute.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemDisplayAllRoute.Text = "显示所有线"
        '
        'ToolStripMenuItemDisplayAllRegion
        '
        Me.ToolStripMenuItemDisplayAllRegion.Name = "ToolStripMenuItemDisplayAllRegion"
        Me.ToolStripMenuItemDisplayAllRegion.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemDisplayAllRegion.Text = "显示所有区域"
        '
        'ToolStripMenuItemHideAllPoints
        '
        Me.ToolStripMenuItemHideAllPoints.Name = "ToolStripMenuItemHideAllPoints"
        Me.ToolStripMenuItemHideAllPoints.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemHideAllPoints.Text = "隐藏所有点"
        '
        'ToolStripMenuItemHideAllRouts
        '
        Me.ToolStripMenuItemHideAllRouts.Name = "ToolStripMenuItemHideAllRouts"
        Me.ToolStripMenuItemHideAllRouts.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemHideAllRouts.Text = "隐藏所有线"
        '
        'ToolStripMenuItemHideAllRegions
        '
        Me.ToolStripMenuItemHideAllRegions.Name = "ToolStripMenuItemHideAllRegions"
        Me.ToolStripMenuItemHideAllRegions.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemHideAllRegions.Text = "隐藏所有区域"
        '
        'ToolStripMenuItemMoreCmd
        '
        Me.ToolStripMenuItemMoreCmd.Name = "ToolStripMenuItemMoreCmd"
        Me.ToolStripMenuItemMoreCmd.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemMoreCmd.Text = "更多命令"
        '
        'ToolStripMenuItem3GMonitor
        '
        Me.ToolStripMenuItem3GMonitor.Name = "ToolStripMenuItem3GMonitor"
        Me.ToolStripMenuItem3GMonitor.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItem3GMonitor.Text = "实时视频"
        '
        'ToolStripMenuItemExportMonitorInfo
        '
        Me.ToolStripMenuItemExportMonitorInfo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.导出为EXCELToolStripMenuItem, Me.导出为文本ToolStripMenuItem})
        Me.ToolStripMenuItemExportMonitorInfo.Name = "ToolStripMenuItemExportMonitorInfo"
        Me.ToolStripMenuItemExportMonitorInfo.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemExportMonitorInfo.Text = "导出"
        '
        '导出为EXCELToolStripMenuItem
        '
        Me.导出为EXCELToolStripMenuItem.Name = "导出为EXCELToolStripMenuItem"
        Me.导出为EXCELToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.导出为EXCELToolStripMenuItem.Text = "导出为EXCEL"
        '
        '导出为文本ToolStripMenuItem
        '
        Me.导出为文本ToolStripMenuItem.Name = "导出为文本ToolStripMenuItem"
        Me.导出为文本ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.导出为文本ToolStripMenuItem.Text = "导出为文本"
        '
        '单窗口监控ToolStripMenuItem
        '
        Me.单窗口监控ToolStripMenuItem.Name = "单窗口监控ToolStripMenuItem"
        Me.单窗口监控ToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.单窗口监控ToolStripMenuItem.Text = "单窗口监控"
        '
        '调试ToolStripMenuItem
        '
        Me.调试ToolStripMenuItem.Name = "调试ToolStripMenuItem"
        Me.调试ToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.调试ToolStripMenuItem.Text = "调试"
        '
        'ToolTipInfo
        '
        Me.ToolTipInfo.IsBalloon = True
        Me.ToolTipInfo.ShowAlways = True
        Me.ToolTipInfo.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipInfo.ToolTipTitle = "说明"
        '
        'CheckBoxAutoSort
        '
        Me.CheckBoxAutoSort.AutoSize = True
        Me.CheckBoxAutoSort.Location = New System.Drawing.Point(755, 5)
        Me.CheckBoxAutoSort.Name = "CheckBoxAutoSort"
        Me.CheckBoxAutoSort.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxAutoSort.TabIndex = 16
        Me.CheckBoxAutoSort.Text = "自动排序"
        Me.ToolTipInfo.SetToolTip(Me.CheckBoxAutoSort, "会影响速度，在不使用时请取消")
        Me.CheckBoxAutoSort.UseVisualStyleBackColor = True
        '
        'DataGridViewFocusOne
        '
        Me.DataGridViewFocusOne.AllowUserToAddRows = False
        Me.DataGridViewFocusOne.AllowUserToDeleteRows = False
        Me.DataGridViewFocusOne.AllowUserToResizeRows = False
        DataGridViewCellStyle33.BackColor = System.Drawing.Color.AliceBlue
        Me.DataGridViewFocusOne.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle33
        Me.DataGridViewFocusOne.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridViewFocusOne.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle34.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle34.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle34.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle34.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle34.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle34.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewFocusOne.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle34
        Me.DataGridViewFocusOne.ColumnHeadersHeight = 30
        Me.DataGridViewFocusOne.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataGridViewFocusOne.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewCheckBoxColumn1, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14})
        Me.DataGridViewFocusOne.ContextMenuStrip = Me.ContextMenuStripPosition
        Me.DataGridViewFocusOne.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewFocusOne.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridViewFocusOne.EnableHeadersVisualStyles = False
        Me.DataGridViewFocusOne.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewFocusOne.Location = New System.Drawing.Point(1, 1)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
    End Sub
End Class
