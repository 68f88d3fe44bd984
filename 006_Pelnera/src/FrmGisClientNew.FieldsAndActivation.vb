' Holds the map client's event-bound helpers (address lookup, TCP client, packet assembly, grid
' display, alert list, batch refresh and several timers) and exposes route, overlay, point-list
' and login state through simple pass-through properties. It also keeps the status-bar online
' counter and switches the main window's map menu on and off as this docked form gains and loses
' focus.
Imports System.Web
Imports System.Threading
Imports System.Media
Imports WindowsControlLibrary
Imports WindowsControlLibrary.ClsHost
Imports WindowsControlLibrary.Mapx
Imports WindowsControlLibrary.VehInfo
Imports System.Drawing.Drawing2D
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.ToolTips
Imports WindowsControlLibrary.BaiduApi
Imports WindowsControlLibrary.GaoDe
Imports WindowsControlLibrary.ClassJsonToTableV2
Imports System.Data.SQLite
Imports GMapCustomTitle
Imports WindowsControlLibrary.Utils
Imports Newtonsoft.Json
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class FrmGisClientNew
    Inherits DockContent

    ''' <summary>
    ''' Being WithEvents, any handler here declared with Handles on this field attaches when the
    ''' field is assigned and detaches from the previous object when it is reassigned.
    ''' </summary>
    Private WithEvents baiduAddrManager As ClassBaiduAPI
    Private WithEvents gaodeAddrManager As ClassGaoDeTipsApi
    Private WithEvents TcpClientAddr As ClassTcpClient

    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a thread-pool thread unless SynchronizingObject is
    ''' set, so handlers that touch controls must marshal to the UI thread.
    ''' </summary>
    Private WithEvents autoTakeScreen As Timers.Timer

    Private WithEvents addrManager As ClassPacketManager  'IP尾包数据流拼包，并通知调用者收到完整包
    Private WithEvents dataGridDispManager As ClassDatagridDispRowManager

    Public Property NaviGMapRoute() As GMap.NET.WindowsForms.GMapRoute
        Get
            Return naviGMapRouteValue
        End Get
        Set(ByVal value As GMap.NET.WindowsForms.GMapRoute)
            naviGMapRouteValue = value
        End Set
    End Property
    ''' <summary>
    ''' 当前界面展示的Route 为 navigateMapRout
    '''  回放时使用。双击dataGridDispManager时将加入。点击 resume 回放时使用。      
    ''' </summary>
    ''' <remarks></remarks>
    Public Property navigateMapRout() As GMap.NET.MapRoute
        Get
            Return navigateMapRoutValue
        End Get
        Set(ByVal value As GMap.NET.MapRoute)
            navigateMapRoutValue = value
        End Set
    End Property
    Private WithEvents timerScroll As Timers.Timer
    Public Property myTempPointLyr() As GMap.NET.WindowsForms.GMapOverlay
        Get
            Return myTempPointLyrValue
        End Get
        Set(ByVal value As GMap.NET.WindowsForms.GMapOverlay)
            myTempPointLyrValue = value
        End Set
    End Property
    Public Property MMapPoints() As List(Of PointLatLng)
        Get
            Return MMapPointsValue
        End Get
        Set(ByVal value As List(Of PointLatLng))
            MMapPointsValue = value
        End Set
    End Property
    '地图是不是谷歌服务器提供的卫星地图
    Public Function GetIsGoogleSateMap() As EnumIsGoogleMap
        Return isGoogleSateMap
    End Function

    Property loginOk() As Boolean
        Get
            Return loginOkValue
        End Get
        Set(ByVal value As Boolean)
            loginOkValue = value
        End Set
    End Property

    Private WithEvents alertMsgList As AlertMsgList  '报警列表

    Private WithEvents TimerForAlert As Timers.Timer

    Private WithEvents BatchRecRefresh As ClassBatchRecRefresh

    Public Sub ResetOnlineVehicleCount()
        ' The label reads online/total, e.g. with 120 grid rows it shows "0/120" after this reset.
        onlineVehicleCount = 0
        ToolStripStatusLabelOnline.Text = String.Format("{1}/{0}", DataGridViewDisp.RowCount, onlineVehicleCount)
    End Sub

    Private Sub FrmGisClientNew_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The main menu must contain an item keyed "ToolStripMenuItemMap", since the string
        ' indexer yields Nothing for an unknown key. Together with Deactivate, this shows the map
        ' menu only while this form is active.
        My.Forms.FrmMain.MyMenuStripMain.Items("ToolStripMenuItemMap").Visible = True
    End Sub

    Private Sub FrmGisClientNew_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        My.Forms.FrmMain.MyMenuStripMain.Items("ToolStripMenuItemMap").Visible = False
    End Sub

End Class
