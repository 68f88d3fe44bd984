' Partial code of the main docking form: the constructor sets up menu colours, the dock theme and
' its strip skins, the title and the visibility of two menu items. The fields hold download flags,
' saved map points, lines and zones keyed by Int32, alert lists, report managers and shared
' vehicle tables. Most managers are created when the form is created and are exposed through
' properties, some of which allow replacement. The loginOk setter also copies its value to
' FrmGisClientNew.
#Region "命名空间，引入相应的dll"

Option Strict On
Imports WindowsControlLibrary
Imports GMap.NET
Imports System.Windows.Forms.DataVisualization.Charting
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Collections.Generic
Imports Newtonsoft.Json.Linq

#End Region
Partial Public Class FrmMain
    Inherits DockContent

    ''' <summary>
    ''' InitializeComponent must run first, because every later line touches designer-created
    ''' controls such as MyMenuStripMain and DockPanelMain, which would still be Nothing before it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        MyMenuStripMain.BackColor = ModulePublicFunction.GetMenuBackGroundColor()
        MyMenuStripMain.ForeColor = ModulePublicFunction.GetMenuFontColor()
        DockPanelMain.DockBackColor = Color.FromArgb(240, 240, 240)
        ' Apply the theme before the two strip skins below, so those skins are set on the skin the
        ' theme holds.
        DockPanelMain.Theme = New ClassDockTheme(DockPanelMain.Theme)
        DockPanelMain.Theme.Skin.DockPaneStripSkin = Functions.GetDockSkin()
        DockPanelMain.Theme.Skin.AutoHideStripSkin = Functions.GetAutoHideSkin()
        DockPanelMain.BorderStyle = BorderStyle.None
        ' The auto-hide strip spans the whole panel and is cut to its edges by its Region, which
        ' Mono does not apply: it goes behind the docked windows so that they stay in sight.
        For Each strip In DockPanelMain.Controls.OfType(Of AutoHideStripBase)().ToList()
            strip.SendToBack()
        Next
        ' The caption comes from Functions.GetDisplayTitle instead of the designer text, so any
        ' Text set in the designer is overwritten here.
        Me.Text = Functions.GetDisplayTitle()
        With Me
            ' The menu item for changing the user name is hidden and the user manager item is
            ' shown, whatever the designer set.
            .ToolStripMenuItemModiUserName.Visible = False
            .ToolStripMenuItemUserManager.Visible = True
        End With
    End Sub

#Region "私有变量"
#Region "其他窗体"
#End Region

    Dim isPointDownloadOk As Boolean = False  '标记点是否下载ok
    Dim isRoadDownloadOk As Boolean = False   '路线是否下载ok
    Dim isZoneDownloadOk As Boolean = False   '区域是否下载ok
    Dim isRealClose As Boolean = False


#Region "设备管理"
    ''' <summary>
    ''' WithEvents lets methods of this class with Handles clauses receive events from this client;
    ''' the same applies to dataManager, photoManager and plzManagerValue below.
    ''' </summary>
    Public WithEvents TcpClientMain As New ClassTcpClient
    Dim mySavedPnts As New Dictionary(Of Int32, NetLibrary.Mapx.MMapPoint) '当前已经保存的区域列表
    Dim mySavedLns As New Dictionary(Of Int32, Mapx.MMLine) '当前已经保存的区域列表
    ''' <summary>
    ''' Zones reuse the MMLine type that lines use, so mySavedLns and mySavedZones hold the same
    ''' element type and differ only in what is put into them.
    ''' </summary>
    Dim mySavedZones As New Dictionary(Of Int32, Mapx.MMLine) '当前已经保存的区域列表
    '---------------------------------
    Dim extendInfo As New List(Of ClassSendMsg)
    Dim loginTime As Integer = 0

    '--------------------报警部分-----------
    Dim ptAlertList As New List(Of BasicAlert)
    Dim alertMsgList As New List(Of ClassAlertMsg)
    Dim zoneAlertList As New List(Of ZoneAlert)

    Dim LnSaveList As New List(Of ClassLn)
#End Region

#Region "菜单栏全局变量"

    Private iniManager As New ClassIniManager("pelnera")  '配置文件管理
    Private photoReportManager As New ClassPhotoReportManager    '照片管理器
    Private WithEvents dataManager As New ClassMyDataManager  '数据管理器
    Private WithEvents photoManager As New ClassPhotoManager(10000) '10000最大长度

    Private accReportManagerValue As New ClassACCReportManager(True)  'ACC报表管理器
    Private oilReportManagerValue As New ClassOilReportManager  '油耗报表管理器
    Private speedReportManagerValue As New ClassSpeedReportManager    '速度管理器
    Private loadOnReportManagerValue As New ClassLoadOnReportManager(True) '装载状态报表管理器
    Private groupManagerValue As New ClassGroupManager '组管理器，即车辆分类
    Private WithEvents plzManagerValue As New ClassPLZManager '点线路管理器

    ''' <summary>
    ''' The ACC, oil, speed and load-on managers have getters only, so callers always get the
    ''' instance made at form creation and cannot swap it, unlike GroupManager below.
    ''' </summary>
    Public ReadOnly Property accReportManager() As ClassACCReportManager
        Get
            Return accReportManagerValue
        End Get
    End Property

    Public ReadOnly Property oilReportManager() As ClassOilReportManager
        Get
            Return oilReportManagerValue
        End Get
    End Property

    Public ReadOnly Property SpeedReportManager() As ClassSpeedReportManager
        Get
            Return speedReportManagerValue
        End Get
    End Property

    Public ReadOnly Property LoadOnReportManager() As ClassLoadOnReportManager
        Get
            Return loadOnReportManagerValue
        End Get
    End Property

    ''' <summary>
    ''' Unlike the read-only report managers, this one can be replaced through the setter, and later
    ''' reads return the new object.
    ''' </summary>
    Public Property GroupManager() As ClassGroupManager
        Get
            Return groupManagerValue
        End Get
        Set(ByVal value As ClassGroupManager)
            groupManagerValue = value
        End Set
    End Property

    ''' <summary>
    ''' This is a Function rather than a property, so callers write plzManager() and get the same
    ''' WithEvents field each time.
    ''' </summary>
    Public Function plzManager() As ClassPLZManager
        Return plzManagerValue
    End Function

#End Region

#End Region
    '调度管理
    Dim TrAckInfo As New Dictionary(Of Date, ClassSendMsg)
    ''' <summary>
    ''' TrAckInfo is keyed by Date, so it holds at most one message per timestamp, and clearing it
    ''' drops all of them at once.
    ''' </summary>
    Public Sub ClearTrackInfo()
        TrAckInfo.Clear()
    End Sub
#Region "公共属性"

    Private driverManagerValue As New ClassDriverManagerClient
    Public Property DriverManager() As ClassDriverManagerClient  '司机管理器的变量
        Get
            Return driverManagerValue
        End Get
        Set(ByVal value As ClassDriverManagerClient)
            driverManagerValue = value
        End Set
    End Property
    Private transDataManagerValue As New ClassTransDataManager
    Public Property TransDataManager() As ClassTransDataManager '透传管理器
        Get
            Return transDataManagerValue
        End Get
        Set(ByVal value As ClassTransDataManager)
            transDataManagerValue = value
        End Set
    End Property

    ''' <summary>
    ''' The setter writes the backing field and also FrmGisClientNew.loginOk, so the two stay in
    ''' step only when the value is set through this property.
    ''' </summary>
    Public Property loginOk() As Boolean
        Get
            Return loginOkValue
        End Get
        Set(ByVal Value As Boolean)
            loginOkValue = Value
            FrmGisClientNew.loginOk = Value
        End Set
    End Property
    Public Property isHasLogin() As Boolean '登陆过程串口
        Get
            Return isHasLoginValue
        End Get
        Set(ByVal Value As Boolean)
            isHasLoginValue = Value
        End Set
    End Property
    '-------------------------------2014-4-10--------------------------------------
    Private dtList As New List(Of DistanceTips)
    Dim crcList As New ClassCrcSendString(30000, 30000)  '暂存发送协议的列表。当收到一个包时候，将会被从这个里面剔除出去
    Dim dayLyReportList As New List(Of ClassDayreport)  '批量日报 列表
    Dim offlineCarList As New Dictionary(Of Int32, ClassSendMsg)
    Dim vehicleLock As Object = New Object
    Dim offLineList As New List(Of ClassOffline)
    Private userInfoValue As New ClassUserInfo
    Public Property UserInfo() As ClassUserInfo
        Get
            Return userInfoValue
        End Get
        Set(ByVal Value As ClassUserInfo)
            userInfoValue = Value
        End Set
    End Property


    '-------------------------------------------------------------2011-1-8-------------------------------
    Dim uvManagerValue As New ClassUserVehicleManager  '用户车辆的关系
    Public Property UvManager() As ClassUserVehicleManager
        Get
            Return uvManagerValue
        End Get
        Set(ByVal value As ClassUserVehicleManager)
            uvManagerValue = value
        End Set
    End Property
    '标记点相对于鼠标
    Public ReadOnly Property GetPToolTip() As Boolean
        Get
            Return pToolTip
        End Get
    End Property
    '车辆相对于鼠标
    Public ReadOnly Property GetVToolTip() As Boolean
        Get
            Return vToolTip
        End Get
    End Property
    Dim liuLiangJiManagerValue As New ClassLiuLiangJiReportManager

    Public Property LiuLiangJiManager() As ClassLiuLiangJiReportManager
        Get
            Return liuLiangJiManagerValue
        End Get
        Set(ByVal value As ClassLiuLiangJiReportManager)
            liuLiangJiManagerValue = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Closing here runs the normal close sequence, which ends in the FormClosed handler below.
    ''' </summary>
    Private Sub mnumainsystemmanagerexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMainSystemManagerExit.Click
        Me.Close()
    End Sub


    '最后一个多轨迹数据
    Private multiDetailsReportList As New List(Of ClassSendMsg)
    Private preSerialNo As Integer = -1 '前一个序列号

    Private Sub FrmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Writes "closed" followed by the current time to the application log when the form has
        ' closed.
        My.Application.Log.WriteEntry("closed" & Now)
    End Sub

#Region "菜单栏"


    '区域管理
    Dim pntManagerValue As New FormPLZManager
    Dim lnManagerValue As New FormPLZManager
    Dim zoneManagerValue As New FormPLZManager

    Dim sendCmdSynValue As New List(Of String)
    ''' <summary>
    ''' Hashtable.Synchronized makes each single read or write go through one lock, but enumerating
    ''' the table still needs a SyncLock on its SyncRoot. The same holds for the registration table
    ''' below.
    ''' </summary>
    Dim vehiclelistValue As Hashtable = Hashtable.Synchronized(New Hashtable())   'Hashtable用于存储多个线程中的共享数据。车辆信息。
    Dim vehicleRegInfolistValue As Hashtable = Hashtable.Synchronized(New Hashtable())   'Hashtable用于存储多个线程中的共享数据。车辆注册信息。
    Dim tangCiValue As New List(Of TangCI)
    Dim tangCiSqlValue As New List(Of TangCISql)
    Dim tangCiDetailsValue As New List(Of TangCIDetails)
#End Region


End Class
