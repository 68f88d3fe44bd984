' Declares the controls and form-level state of a dockable window (a WeifenLuo DockContent) that
' hosts a GMap.NET map with a drawing and navigation toolbar, a map-provider menu and several data
' grids. No logic appears here; every part of this partial class shares these fields. Fields
' without an initializer start as Nothing, False or 0 until another part of the class assigns
' them. The lists created inline already exist when the constructor runs.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.ComponentModel
Imports System.Web

Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.Projections
Imports GMap.NET.ObjectModel
Imports GMap.NET.Internals
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx
Imports PublicClass

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means any handler declared with Handles elsewhere in the class attaches to
    ''' whatever grid is assigned here, and moves to the new instance if the field is reassigned.
    ''' </summary>
    Friend WithEvents DataGridViewAlertMsg As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents DataGridViewCmdLogList As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents DataGridViewSystemLog As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents DataGridViewFocusOne As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents DataGridViewBaoYang As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents DataGridViewOffline As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents DataGridViewDriverWorkLog As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents DataGridViewOfflineReport As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelEx1 As WindowsControlLibrary.MyControls.YPanel
    ''' <summary>
    ''' The ToolStrip and the buttons after it are separate fields, so handlers can refer to each
    ''' button directly, for example to set its Checked state.
    ''' </summary>
    Friend WithEvents ToolStripGisMonitor As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonPan As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonArrow As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonAddLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonAddPoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonAddZone As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonHideRegion As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonAlertPoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDistance As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonSelectTool As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonFullMap As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonExportMap As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonSaveCurrView As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonPrintMap As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonSearchRect As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonFullScreen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonItemSearchPoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents TableLayoutPanelMain As WindowsControlLibrary.MyControls.YTableLayoutPanel
    ''' <summary>
    ''' The menu items below this drop-down are the entries for choosing a map source; their
    ''' handlers are not wired in this declaration.
    ''' </summary>
    Friend WithEvents ToolStripDropDownButtonMapSelect As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents GoogleMapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripTextBoxGoogleMap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripTextBoxGoogleSat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripTextBoxGoogleHybrid As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ToolStripMenuItemDisplayAllRoute As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDisplayAllRegion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHideAllPoints As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHideAllRouts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHideAllRegions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemGaoDe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GaoDeMapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GaoDeSateMapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBoxShowAlertBox As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAutoSort As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler can touch the grids and
    ''' map without marshalling.
    ''' </summary>
    Friend WithEvents TimerResort As System.Windows.Forms.Timer
    Friend WithEvents ToolStripStatusLabelLoadOn As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolTipNormal As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Despite the name this is a ToolStripComboBox, so it has an Items list as well as the typed
    ''' text.
    ''' </summary>
    Friend WithEvents ToolStripTextBoxSearch As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents 调试ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ColRecNow is the only checkbox column in this block; the remaining columns hold text cells,
    ''' so their values need parsing before numeric use.
    ''' </summary>
    Friend WithEvents ColRecNow As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColGroupName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVehicleName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVehicleSpeed As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAngle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColAreaName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colInterval As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIsValide As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIsOnline As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnIsLoadOn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnIsPowerOn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnWeight As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnOther As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLongtitude As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLatitude As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTerminalID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnMemo As System.Windows.Forms.DataGridViewTextBoxColumn

    Private iniManager As ClassIniManager

    Private showDetails As Boolean '用于控制超速是是否显示详细信息(速度、时速、地点)

    ''' <summary>
    ''' At class level Dim declares a Private field, so these fields have the same access as the
    ''' Private ones above.
    ''' </summary>
    Dim isShowAlertBox As Boolean

    Dim currentEnterObject As Object   '表格中的行

    ''' <summary>
    ''' None of the settings in this block has an initializer: Booleans start False, Integers 0 and
    ''' Strings Nothing, so code that reads them before they are loaded sees those defaults.
    ''' </summary>
    Dim overSpeedWave As String
    Dim colWeightEnable As Boolean
    Dim colPresureEnable As Boolean
    Dim isCloseNotify As Boolean   '提示窗口是否关闭
    Dim colOilEnable As Boolean
    Dim colDistanceEnable As Boolean
    Dim colTempEnable As Boolean
    Dim colVoltageEnable As Boolean
    Dim colAltitudeEnable As Boolean
    Dim appDisplayGateway As Boolean
    Dim appDisplayOverspeed As Boolean
    Dim appDisplayPowerCut As Boolean
    Dim appDisplayEmergent As Boolean
    Dim appIsPopupEmergencyAlert As Boolean
    Dim appEmergent As Integer
    Dim appEmergentWav As Integer
    Dim appOverspeed As Integer
    Dim appOverspeedWave As Integer
    Dim appPowerCut As Integer
    Dim appPowerCutWave As Integer
    Dim appMoving As Integer
    Dim appMovingWave As Integer
    Dim appOnline As Integer
    Dim appOnLineWave As Integer
    Dim appOffline As Integer
    Dim appOfflineWave As Integer
    Dim appIntervalBoolean As Boolean
    Dim appIntervalDisable As Boolean
    Dim appIntervalOri As Boolean
    Dim appLoadOnTrueStr As String
    Dim appLoadOnFalseStr As String
    Dim appLoadOnStopStr As String
    Dim appUserConfigAltitudeEnabled As Boolean
    Dim appUserConfigAltitudeTrueStr As String
    Dim appUserConfigAltitudeZeroStr As String
    Dim appUserConfigAltitudeFalseStr As String
    Dim appUserConfigAltitudeHeaderStr As String
    Dim appUserConfigVoltageEnable As Boolean
    Dim appUserConfigVoltageTrue As String
    Dim appUserConfigVoltageZero As String
    Dim appUserConfigVoltageFalse As String
    Dim appUserConfigVoltageHeader As String
    Dim appLoadOnHeader As String
    Dim appZeroRefresh As Boolean

    Dim appAutoSaveAlertImage As Boolean
    Dim appAutoCenterWhenAlert As Boolean



    ''' <summary>
    ''' GMapRoute is the Windows Forms overlay object that can be drawn, while MapRoute is the core
    ''' GMap.NET route data; keeping both lets the points and the drawn line be handled separately.
    ''' </summary>
    Dim naviGMapRouteValue As GMap.NET.WindowsForms.GMapRoute '导航线
    Dim navigateMapRoutValue As GMap.NET.MapRoute '导航路线


    ''' <summary>
    ''' Created at construction, so it is never Nothing at first; a List allows duplicate entries,
    ''' and nothing here prevents the same form being added twice.
    ''' </summary>
    Dim singleMonitorId As New List(Of FormSingleMonitor)   '单监控窗体序号和窗体对象
    Dim trAckVID As String
    Dim focusVid As String

    Dim flashCount As Integer
    Dim advString As String    '显示的报警信息
    Dim advTime As Integer    '每个车显示报警信息的次数
    ''' <summary>
    ''' Single precision matches the float coordinates that GDI+ text drawing accepts.
    ''' </summary>
    Dim drawX As Single, drawY As Single  '绘制的文字坐标
    Dim messageStep As Integer
    ''' <summary>
    ''' These overlays are not created here and stay Nothing until assigned, unlike MMapPointsValue,
    ''' which starts as an empty list.
    ''' </summary>
    Dim myTempPointLyrValue As GMapOverlay
    Dim searchLyr As GMapOverlay
    Dim MMapPointsValue As New List(Of GMap.NET.PointLatLng)

    Dim myAddLineName As String
    Dim myAddLineColor As Color
    Dim myAddLineWith As Integer

    ''' <summary>
    ''' ObservableCollectionThreadSafe is the GMap.NET collection type that GMapOverlay uses for its
    ''' Polygons and Routes, so items can move between an overlay and these lists without
    ''' conversion.
    ''' </summary>
    Dim hidedRegions As ObservableCollectionThreadSafe(Of GMapPolygon)
    Dim hidedLines As ObservableCollectionThreadSafe(Of GMapRoute)
    Dim lyrMyLayer As GMapOverlay
    Dim lyrTemp As GMapOverlay
    ''' <summary>
    ''' Starts empty rather than Nothing, so points can be added without a null check.
    ''' </summary>
    Dim tempPts As New List(Of PointLatLng)
    Dim gRecPolyGon As GMapPolygon
    ''' <summary>
    ''' GMarkerGoogleType is the GMap.NET enum of built-in marker icons; pairing it with flashCar
    ''' lets one marker's icon type be held alongside the marker itself.
    ''' </summary>
    Dim oldColor As GMarkerGoogleType
    Dim flashCar As GMarkerGoogle

    ''' <summary>
    ''' Not initialized, so code must handle Nothing before the first search fills it.
    ''' </summary>
    Dim searchPointsList As List(Of ClassSearchPoint)  '搜索出来的点的集合
    Dim isGoogleSateMap As NetLibrary.Mapx.EnumIsGoogleMap
    ''' <summary>
    ''' A Boolean field defaults to False, so the form starts in the state where this flag is unset.
    ''' </summary>
    Dim loginOkValue As Boolean

    Dim markerClick As WindowsControlLibrary.ClassMonitor
    Dim monitorManager As WindowsControlLibrary.ClassMonitorManager
    Dim tempFile As String
    Dim viewListFile As String
    ''' <summary>
    ''' Left as Nothing unless assigned; .NET Parse and ToString overloads given a Nothing provider
    ''' fall back to the current culture.
    ''' </summary>
    Dim provider As IFormatProvider
    ''' <summary>
    ''' Hashtable keys and values are typed Object, so lookups need casts, and indexing a missing
    ''' key returns Nothing instead of throwing.
    ''' </summary>
    Dim vArray As Hashtable
    Dim viewList As List(Of PublicClass.ViewList)  '视野配置

    Dim ToolStripMenuVehicleName As String '右键菜单车辆名称
    Dim lastPosFile As String  '最后位置
    Dim onlineVehicleCount As Integer   '在线数量
    Dim chkRecMsg As Boolean '是否勾选了收到信息框
    Dim chkOffline As Boolean   '是否勾选了盲区
    Dim showDailyReport As Boolean ''是否选中了日报对应的checkbox
    ''' <summary>
    ''' Also a Hashtable with no initializer, so it must be created before the first Add or lookup.
    ''' </summary>
    Dim monitorTid As Hashtable

    Dim oilPercent As Boolean
    Dim isVnoAlwaysDisplayed As Boolean  '是否一直显示车辆编号
    ''' <summary>
    ''' Holding a Cursor here lets a temporary cursor be swapped in and the previous one restored
    ''' afterwards.
    ''' </summary>
    Dim cursorBefore As Cursor
    Dim preLabel As String

    ''' <summary>
    ''' Declared without WithEvents, so Handles clauses cannot bind to this panel; any events would
    ''' need AddHandler.
    ''' </summary>
    Dim pAlertPanel As WindowsControlLibrary.MyControls.YPanel

    Dim heartManager As WindowsControlLibrary.ClassHeartManager          '心跳管理器

    Dim gMapCursorNameValue As String
    ''' <summary>
    ''' Like the other Hashtables here, these start as Nothing and hold untyped entries.
    ''' </summary>
    Dim vehicleListValue As Hashtable
    Dim debugFormHash As Hashtable
End Class
