' Runs the main window's log-on and data-loading cycle, and handles its settings, logging and
' shutdown. Load connects the shared log events to a Serilog file-and-console logger, reads the
' ini values, hides the window and calls Relogin; the log-on menu item can call Relogin again
' later. Relogin repeats the log-on dialog, clears the group and vehicle collections, downloads
' groups and last positions, and fills the GIS client window and docked panes. It then opens the
' MQTT client and calls DoSendMsgQueue. The loginOk property keeps this form and the GIS client
' window flagged together while loading runs.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Net.Sockets
Imports System.Web
Imports CommonDll
Imports WeifenLuo.WinFormsUI.Docking
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx
Imports System.Drawing.Imaging
Imports System.IO
Imports Newtonsoft.Json
Imports NetLibrary
Imports Serilog
Imports NetLibrary.Mapx
Imports System.Media
Imports GMap.NET
Imports System.Windows.Forms.DataVisualization.Charting
Imports MQTTnet.Client

Partial Public Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' The MQTT topic names start empty, and nothing in this file assigns them.
    ''' </summary>
    Dim mqttTopicData As String = ""
    Dim mqttTopicAlert As String = ""
    Dim mqttTopicCmd As String = ""
    Dim mqttTopicUp As String = ""

    ''' <summary>
    ''' Until Load runs, entries go through the global Serilog logger tagged with this form's type.
    ''' Load then replaces this field with a file-and-console logger.
    ''' </summary>
    Private _log As ILogger = Serilog.Log.ForContext(Of FrmMain)()
    Public Sub WriteEntry(ByVal txt As String)
        _log.Information(txt)
    End Sub

    ''' <summary>
    ''' The TraceEventType argument is ignored, so every exception is logged at Error level with ext
    ''' as its message.
    ''' </summary>
    Public Sub WriteException(ByVal ex As Exception, ByVal tet As TraceEventType, ext As String)
        _log.Error(ex, ext) '写异常
    End Sub


    Private Sub FrmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' This is set before anything else in the handler, so it is already true even if a
            ' later step throws.
            isRealClose = True

            UserLogonDialog.Close()
            ' The point, line and zone xml files are removed only when the appExitClrObj setting
            ' is on. Each file is deleted only if it exists, and a failure is logged as Critical
            ' without stopping the close.
            If My.Settings.appExitClrObj Then
                Try
                    Dim myFile As Microsoft.VisualBasic.MyServices.FileSystemProxy = My.Computer.FileSystem
                    Dim filename As String = Me.plzManagerValue.GetxmlFile(WindowsControlLibrary.Mapx.EnumMapxObjectType.Point)
                    If myFile.FileExists(filename) Then myFile.DeleteFile(filename)

                    filename = Me.plzManagerValue.GetxmlFile(WindowsControlLibrary.Mapx.EnumMapxObjectType.Line)
                    If myFile.FileExists(filename) Then myFile.DeleteFile(filename)

                    filename = Me.plzManagerValue.GetxmlFile(WindowsControlLibrary.Mapx.EnumMapxObjectType.Zone)
                    If myFile.FileExists(filename) Then myFile.DeleteFile(filename)
                    myFile = Nothing

                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "FormClosing")

                End Try

            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FrmMain_FormClosing")

        End Try
    End Sub

    ''' <summary>
    ''' Each call starts over: it shows the log-on dialog, wipes the loaded groups and vehicles, and
    ''' downloads them again for the account that logged on.
    ''' </summary>
    Private Sub Relogin()
        ' 第1步：登录认证
        Dim loginState As LoginState = LoginState.取消
        ' A failed log-on shows the dialog again. Only success, cancel or log-on cancel end the
        ' loop, because a state with no matching case also loops again.
        Do
            loginState = CheckLogin(True)
            Select Case loginState
                Case LoginState.成功, LoginState.取消, LoginState.登录取消
                    Exit Do
                Case LoginState.失败
                    Continue Do
            End Select
        Loop

        ' Log-on cancel returns and leaves the current data and window as they are. Cancel closes
        ' the main window, which runs the FormClosing cleanup. Success falls through to loading.
        Select Case loginState
            Case LoginState.成功
            Case LoginState.登录取消
                Return
            Case LoginState.取消
                Me.Close()
                Return
        End Select

        ' 标记已登录
        Me.isHasLogin = True
        Me.WriteStatus("登陆成功！正在加载", Color.Blue)
        If Not Me.Visible Then Me.Visible = True

        ' Both collections are emptied before downloading, so a repeated log-on does not mix the
        ' previous account's groups and vehicles with the new ones.
        GroupManager.Clear()
        vehiclelist.Clear()
        ' Setting this to False also clears the GIS client's flag through the property setter,
        ' which marks the data as not ready until loading finishes.
        Me.loginOk = False
        ShowDownloadStatus("")

        Dim yx As List(Of KeyValuePair(Of String, String))
        Dim list As List(Of ClassGroup)
        Dim g As ClassGroup
        Dim frm As FrmGisClientNew = _frmGisClientNew
        ' The GIS window is docked as a document only the first time, when its handle does not
        ' exist yet.
        If Not frm.IsHandleCreated Then
            frm.ShowHint = DockState.Document
            frm.Show(DockPanelMain)
        End If

        Me.WriteStatus("登陆成功！" & UserInfo.UserName, Color.Blue)

        frm.ClearAllVehicles()

        frm.ComboBoxVehicleList.Items.Clear()
        frm.DataGridViewDisp.Rows.Clear()
        frm = Nothing

        ShowDownloadStatus("正在下载车辆数据....")
        yx = New List(Of KeyValuePair(Of String, String))
        yx.Add(New KeyValuePair(Of String, String)("centerSn", UserInfo.CenterSN))
        yx.Add(New KeyValuePair(Of String, String)("isTidLogin", CStr(False)))
        ' A Nothing reply from DoGet becomes an empty list, so the loop below and GroupManager
        ' never receive Nothing.
        list = If(DoGet(Of List(Of ClassGroup))("groupinfo/GetGroupInfoListTreeByCentersn", yx, "relogin"), New List(Of ClassGroup))
        GroupManager.GroupList = list
        For Each g In list
            If g.SubVehicleList.Count > 0 Then
                For Each v As ClassVehicleInfo In g.SubVehicleList
                    ' A vehicle listed under several groups is keyed by TerminalID and kept once.
                    ' The instance from the first group wins.
                    If Not vehiclelist.ContainsKey(v.TerminalID) Then vehiclelist.Add(v.TerminalID, v)
                Next
            End If
        Next
        ShowDownloadStatus("分组信息下载完毕....")

        ' An "all groups" entry with groupID -1 and belongto -2 is added after the downloaded
        ' groups. Its ID does not come from the server.
        Dim _defaultGroup As New ClassGroup
        With _defaultGroup
            .groupID = -1
            .GroupName = "所有分组"
            .Centersn = UserInfo.CenterSN
            .GroupAddress = 1
            .belongto = -2
            .GroupManager = 1
            .GroupPhone = 1
        End With

        '----------DefaultGroup--------
        GroupManager.Add(_defaultGroup)
        If Not My.Settings.appShowCheckAll Then
            _frmGisClientNew.SelectAllGroup()
        End If

        ' Exceptions from here on are written to the GIS client's system log with "relogin"
        ' appended. The earlier steps are outside this Try, so their exceptions reach the caller.
        Try

            If My.Settings.appVehicleTree Then
                Dim treeFrm As FormVehicleTree = FormVehicleTree
                If Not treeFrm.IsHandleCreated Then
                    treeFrm.ShowHint = DockState.DockLeftAutoHide
                    treeFrm.Show(DockPanelMain)
                End If
                treeFrm = Nothing
            End If

            Dim PublicList As FrmSearchList = FrmSearchList
            If Not PublicList.IsHandleCreated Then
                PublicList.ShowHint = DockState.DockRightAutoHide
                PublicList.Show(DockPanelMain)
            End If
            PublicList = Nothing

            Me.InitTaxiCall()

            If My.Settings.appMonitorTool Then
                _frmGisClientNew.ToolStripGisMonitor.Visible = True
            End If

            ' When the photo pane is created for the first time, it is docked as a document and
            ' the GIS window is shown again as a document after it.
            If Not FrmPhoto.IsHandleCreated Then
                FrmPhoto.ShowHint = DockState.Document
                FrmPhoto.Show(DockPanelMain)

                _frmGisClientNew.Show(DockPanelMain, DockState.Document)
            End If

            With _frmGisClientNew
                ModuleVehicle.GetComboxDisplayName(.LabelVehicle)
                ModuleVehicle.ComboxVehicleRefresh(WindowsControlLibrary.ModuleGroupTree.ConvertHashtableToList(vehiclelist), .ComboBoxVehicleList, .LabelVehicle.Tag)
            End With

            _frmGisClientNew.ResetOnlineVehicleCount()
            _frmGisClientNew.ScrollDisplay()

            With _frmGisClientNew
                .BatchGpsLiXianDisplay(UserInfo.BatchGpsLiXian)
                .BatchAlertDisplay(UserInfo.BatchAlert)
                .BatchGpsBaoYang(UserInfo.SetDistanceTip)
            End With

            ' loginOk becomes True only after the combo box, counts and batch displays are set. An
            ' exception above leaves it False.
            Me.loginOk = True
            StopDownloadStatus()

            Dim endServiceFrm As New FormEndServiceList
            With endServiceFrm
                Dim count As Integer = .BatchEndServeDate(vehiclelist)
                If count > 0 Then
                    .Show(Me)
                End If
            End With
            ' DateDiff counts whole days from now to EndDate. An end date 2 days away gives 2 and
            ' warns; 3 days away gives 3 and does not. An end date already passed gives a negative
            ' value and also warns.
            If DateDiff(DateInterval.Day, Now, UserInfo.EndDate) < 3 Then
                MsgBox("帐号即将到期，请联系服务商...")
            End If

            _frmGisClientNew.CmdVehicleListAddDispDo(vehiclelist)

            ' The same parameter list is cleared and refilled for the last-position request.
            yx.Clear()
            yx.Add(New KeyValuePair(Of String, String)("centersn", UserInfo.CenterSN))
            yx.Add(New KeyValuePair(Of String, String)("isReal", CStr(True)))
            yx.Add(New KeyValuePair(Of String, String)("isContainsInvalid", CStr(True)))
            yx.Add(New KeyValuePair(Of String, String)("isTidLogin", CStr(False)))
            Dim msgList As List(Of WindowsControlLibrary.ClassSendMsg) = DoGet(Of List(Of WindowsControlLibrary.ClassSendMsg))("webapi/GetAllLastPlanetDataByCenterSN", yx, "relogin2")

            ' Each returned message is queued and cached under its terminal ID. A Nothing reply
            ' skips this step, but the MQTT client is still created.
            If Not msgList Is Nothing Then
                For Each msg As WindowsControlLibrary.ClassSendMsg In msgList
                    msgQueue.Enqueue(msg)
                    msgCache.Add(msg.MyTerminalID, msg, 0) ' 缓冲作用基本上只能保留最后一条数据，现在问题是要是车辆上线，又掉线了这样的集合就不准确了
                Next

            End If
            ' The MQTT client gets the saved user name and password. DoSendMsgQueue runs only
            ' after the downloaded messages are already in msgQueue.
            newMqttClient(My.Settings.appUserName, My.Settings.appPassword)
            DoSendMsgQueue()

        Catch ex As Exception
            _frmGisClientNew.SystemLogWrite(ex.Message & "relogin")

        End Try

    End Sub


    ''' <summary>
    ''' Saved map objects are kept by integer key, and zones use the same MMLine type as lines.
    ''' </summary>
    Private mySavedPnts As New Dictionary(Of Integer, MMapPoint)
    Private mySavedLns As New Dictionary(Of Integer, MMLine)
    Private mySavedZones As New Dictionary(Of Integer, MMLine)



    ''' <summary>
    ''' The menu colours and the dock skin are applied after InitializeComponent, because the
    ''' controls exist only from then on.
    ''' </summary>
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        MyMenuStripMain.BackColor = GetMenuBackGroundColor()
        MyMenuStripMain.ForeColor = GetMenuFontColor()
        DockPanelMain.DockBackColor = Color.FromArgb(240, 240, 240)
        DockPanelMain.SkinStyle = CType(1, WeifenLuo.WinFormsUI.Docking.Skins.Style)
        DockPanelMain.Skin.DockPaneStripSkin = GetDockSkin()
        DockPanelMain.Skin.AutoHideStripSkin = GetAutoHideSkin()
        DockPanelMain.BorderStyle = BorderStyle.None
        Me.Text = appDisplayTitle
        Me.ToolStripMenuItemModiUserName.Visible = False
        Me.ToolStripMenuItemUserManager.Visible = True
    End Sub

    ''' <summary>
    ''' Ini values are stored under the name "pelnera", and Load reads its startup settings through
    ''' this manager.
    ''' </summary>
    Public WithEvents iniManager As New CommonDll.ClassIniManager(Of EnumINI)("pelnera", "")

    '所有全局的控件操作不能在其他线程，所以很多通信都返回一个消息，在控件的基本操作包括所有socket的通信都在主线程
    Public ReadOnly Property accReportManager() As ClassACCReportManager
        Get
            Return accReportManagerValue
        End Get
    End Property

    ''油耗管理 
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

    ''装卸管理 
    Public ReadOnly Property LoadOnReportManager() As ClassLoadOnReportManager
        Get
            Return loadOnReportManagerValue
        End Get
    End Property

    Public Function plzManager() As ClassPLZManager
        Return plzManagerValue
    End Function


    ''' <summary>
    ''' Track messages are keyed by their timestamp, so each DateTime value holds one message.
    ''' ClearTrackInfo empties the whole set.
    ''' </summary>
    Private TrAckInfo As New Dictionary(Of DateTime, ClassSendMsg)
    Private Property photoManager As New ClassPhotoManager(10000)

    Public Sub ClearTrackInfo()
        TrAckInfo.Clear()
    End Sub

    Public Property DriverManager() As ClassDriverManagerClient
        Get
            Return driverManagerValue
        End Get
        Set(value As ClassDriverManagerClient)
            driverManagerValue = value
        End Set
    End Property

    Private offlineCarList As New Dictionary(Of Integer, ClassSendMsg)
    Private vehicleLock As New Object

    ''' <summary>
    ''' The setter also pushes the value to the GIS client window, so both flags change together.
    ''' </summary>
    Public Property loginOk() As Boolean
        Get
            Return loginOkValue
        End Get
        Set(value As Boolean)
            loginOkValue = value
            _frmGisClientNew.loginOk = value
        End Set
    End Property
    Public Property isHasLogin() As Boolean
        Get
            Return isHasLoginValue
        End Get
        Set(value As Boolean)
            isHasLoginValue = value
        End Set
    End Property


    Public ReadOnly Property GetPToolTip() As Boolean
        Get
            Return pToolTip
        End Get
    End Property

    Public ReadOnly Property GetVToolTip() As Boolean
        Get
            Return vToolTip
        End Get
    End Property

    Private Sub mnumainsystemmanagerexit_Click(sender As Object, e As EventArgs) Handles mnuMainSystemManagerExit.Click
        ' Close raises FormClosing and FormClosed, so on this exit path the log-on dialog is
        ' closed, the xml cleanup runs and "closed" is logged.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Logs "closed" with the current time once the form has closed, which is after FormClosing.
    ''' </summary>
    Private Sub FrmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ClassMyLog.WriteEntry("closed" & Now())

    End Sub

    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The handlers are attached before _log is replaced, so ClassMyLog entries reach
            ' whichever logger the field holds at the time of each call.
            AddHandler ClassMyLog.WriteEntryEvent, AddressOf WriteEntry
            AddHandler ClassMyLog.WriteExceptionEvent, AddressOf WriteException
            ' Writes to UniGPSlog.log in the current running directory and also to the console.
            _log = New LoggerConfiguration().WriteTo.File(String.Format("{0}\UniGPSlog.log", ModulePublic.GetCurrentRunningDir())).WriteTo.Console().CreateLogger()
            _log.Information("Starting up")
            ClassMyLog.WriteEntry("load")

            appCopyRight = iniManager.ReadIniValue(EnumINI.appCopyRight, "")
            oilAddValue = iniManager.ReadIniValue(EnumINI.oilAddValue, "")
            appGaodeKey = iniManager.ReadIniValue(EnumINI.appGaodeKey, "")
            oilSubValue = iniManager.ReadIniValue(EnumINI.oilSubValue, "")
            serverIP = iniManager.ReadIniValue(EnumINI.serverIP, "")
            serverPort = iniManager.ReadIniValue(EnumINI.serverPort, "")
            overSpeedValue = iniManager.ReadIniValue(EnumINI.overSpeedValue, "")
            appDisplayTitle = iniManager.ReadIniValue(EnumINI.appDisplayTitle, "")
            lowSpeedValue = iniManager.ReadIniValue(EnumINI.lowSpeedValue, "")
            ' When no map key is stored, a fixed value is written back to the ini file, but
            ' appGaodeKey itself stays empty for this run.
            If appGaodeKey.Length = 0 Then
                iniManager.WriteIni(EnumINI.appGaodeKey, "YOUR_AMAP_KEY", "") ''高德地图key
            End If

            ' The window stays hidden until Relogin succeeds and makes it visible; a cancel inside
            ' Relogin closes it instead.
            Me.Visible = False
            Relogin()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)

        End Try

    End Sub


    ''' <summary>
    ''' Logging on again from the menu clears and reloads all groups and vehicles. This handler has
    ''' no Try, so exceptions from the steps before Relogin's Try are not caught here.
    ''' </summary>
    Private Sub 登陆ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 登陆ToolStripMenuItem.Click
        Relogin()
    End Sub


End Class
