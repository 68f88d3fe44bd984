' Declares the state behind a dockable window (a WeifenLuo DockContent) that works with vehicle
' tracks on a GMap.NET map. When an instance is created, its fields copy voltage, altitude, load
' and column-visibility values from My.Settings and build report-manager, INI and address-manager
' objects. The map overlays, route and temporary point lists are declared here for the class's
' other parts to fill. Disposal releases the designer's component container before the base form's
' own cleanup.
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports WindowsControlLibrary

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmTrack
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base DockContent still disposes even if disposing the
        ' component container throws.
        Try
            ' Components are released only on an explicit Dispose call (disposing is True) and
            ' only if the designer created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的

    Private downloadOk As Boolean
    ''' <summary>
    ''' Created together with the form and kept for its whole lifetime.
    ''' </summary>
    Private cr As New PublicClass.CarRunning   '监控ucpro调用类实例
#Region "所有设置类变量定义"
    ''' <summary>
    ''' These settings are read once, when the instance is created, so later changes to My.Settings
    ''' are not seen by an open window.
    ''' </summary>
    Dim appUserConfigVoltageEnable As Boolean = My.Settings.appUserConfigVoltageEnable
    Dim appUserConfigVoltageTrue As String = My.Settings.appUserConfigVoltageTrue
    Dim appUserConfigVoltageZero As String = My.Settings.appUserConfigVoltageZero
    Dim appUserConfigVoltageFalse As String = My.Settings.appUserConfigVoltageFalse
    Dim appUserConfigVoltageHeader As String = My.Settings.appUserConfigVoltageHeader

    Dim appUserConfigAltitudeEnabled As Boolean = My.Settings.appUserConfigAltitudeEnabled
    Dim appUserConfigAltitudeTrueStr As String = My.Settings.appUserConfigAltitudeTrue
    Dim appUserConfigAltitudeZeroStr As String = My.Settings.appUserConfigAltitudeZero
    Dim appUserConfigAltitudeFalseStr As String = My.Settings.appUserConfigAltitudeFalse
    Dim appUserConfigAltitudeHeaderStr As String = My.Settings.appUserConfigAltitudeHeader

    Dim appLoadOnTrueStr As String = My.Settings.appLoadOnTrue
    Dim appLoadOnFalseStr As String = My.Settings.appLoadOnFalse
    Dim appLoadOnStopStr As String = My.Settings.appLoadOnStop

#End Region

    '当前轨迹记录的索引
    Private currentTrack As Integer
    '总记录数
    Private rowCount As Integer
    '总里程数
    Private totalDistance As Single
    '信息栏信息
    Private vehicleInfoListValue As Hashtable = Hashtable.Synchronized(New Hashtable) '存放车辆信息的hashtable
    '加速度数据分析工具
    Private accReportManager As New ClassACCReportManager(True)
    ' 速度信息报表生成类实例
    Private speedReportManager As New ClassSpeedReportManager()
    '油量信息报表生成类实例
    Private oilReportManager As New ClassOilReportManager()
    '装卸状态信息报表生成类实例
    Private loadOnReportManager As New ClassLoadOnReportManager(True)

    ''' <summary>
    ''' The constructor is passed the fixed name "pelnera".
    ''' </summary>
    Private iniManager As New ClassIniManager("pelnera")

    ''' <summary>
    ''' WithEvents allows this class's methods to handle this object's events through Handles
    ''' clauses.
    ''' </summary>
    Private WithEvents cBatchSaveLine As New ClassSaveLine

    ''' <summary>
    ''' Until code assigns them, the three overlay fields and trackRoute are Nothing, so they must
    ''' be created before any markers or routes are added.
    ''' </summary>
    Private myCarLyr As GMapOverlay         '当 Mapcontrol 加载以后，生成车辆跟踪图
    Private myTrackPointLyr As GMapOverlay        '当没有轨迹线的时候的处理，生成监控点
    Private myTrackLineLyr As GMapOverlay         '画轨迹
    Private trackRoute As GMapRoute
    Private trackInfo As New List(Of ClassSendMsg)


#Region "地图上点的设置"
    Private myTempPointLyrValue As GMapOverlay
    ''' <summary>
    ''' The list starts empty and is created with the form, so it is never Nothing.
    ''' </summary>
    Private MMapPointsValue As New List(Of PointLatLng) '设置添加点的坐标
    Private myAddLineName As String           '拉线的名称
    Private myAddLineWith As Integer          '拉线的宽度
    Private myAddLineColor As Color           '拉线的颜色

    Dim lyrTemp As GMapOverlay                  '地图上点的layer
    Dim tempPts As New List(Of PointLatLng)     '当地图上画线的时候的，点的列表

#End Region

    '数据列
    Private colOilEnable As Boolean = My.Settings.appcolOilShow
    ''' <summary>
    ''' Column-visibility flags are also copied from settings once, when the instance is created.
    ''' </summary>
    Private colDistanceEnable As Boolean = My.Settings.appcolDistanceShow
    Private colTempEnable As Boolean = My.Settings.appcolTempShow
    Private colVoltageEnable As Boolean = My.Settings.appcolVoltageShow
    Private colAltitudeEnable As Boolean = My.Settings.appcolAltitudeShow
    Private colWeightEnable As Boolean = My.Settings.appcolWeightShow
    Private colPresureEnable As Boolean = My.Settings.appcolPresureShow

    ''' <summary>
    ''' Friend and WithEvents, so its events can be handled here and the object can be reached from
    ''' elsewhere in the assembly.
    ''' </summary>
    Friend WithEvents trackAddrManager As New ClassTrackAddrManager

    Private currentDownloadCarValue As New ClassVehicleInfo
    Private trackTypeValue As TrackType

    ''' <summary>
    ''' The field initializers above have already run before InitializeComponent builds the
    ''' controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
