Partial Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DockPanelSkin1 As WeifenLuo.WinFormsUI.Docking.DockPanelSkin = New WeifenLuo.WinFormsUI.Docking.DockPanelSkin()
        Dim AutoHideStripSkin1 As WeifenLuo.WinFormsUI.Docking.AutoHideStripSkin = New WeifenLuo.WinFormsUI.Docking.AutoHideStripSkin()
        Dim DockPanelGradient1 As WeifenLuo.WinFormsUI.Docking.DockPanelGradient = New WeifenLuo.WinFormsUI.Docking.DockPanelGradient()
        Dim TabGradient1 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Dim DockPaneStripSkin1 As WeifenLuo.WinFormsUI.Docking.DockPaneStripSkin = New WeifenLuo.WinFormsUI.Docking.DockPaneStripSkin()
        Dim DockPaneStripGradient1 As WeifenLuo.WinFormsUI.Docking.DockPaneStripGradient = New WeifenLuo.WinFormsUI.Docking.DockPaneStripGradient()
        Dim TabGradient2 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Dim DockPanelGradient2 As WeifenLuo.WinFormsUI.Docking.DockPanelGradient = New WeifenLuo.WinFormsUI.Docking.DockPanelGradient()
        Dim TabGradient3 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Dim DockPaneStripToolWindowGradient1 As WeifenLuo.WinFormsUI.Docking.DockPaneStripToolWindowGradient = New WeifenLuo.WinFormsUI.Docking.DockPaneStripToolWindowGradient()
        Dim TabGradient4 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Dim TabGradient5 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Dim DockPanelGradient3 As WeifenLuo.WinFormsUI.Docking.DockPanelGradient = New WeifenLuo.WinFormsUI.Docking.DockPanelGradient()
        Dim TabGradient6 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Dim TabGradient7 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.MyMenuStripMain = New System.Windows.Forms.MenuStrip()
        Me.mnuMainSystemManager = New System.Windows.Forms.ToolStripMenuItem()
        Me.登陆ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemModiUserName = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemChangePwd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDisconnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemUserManager = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMainSystemManagerExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.打开窗口ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemMonitor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemTrAck = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1VehicleList = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemOneKeyNavi = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemCenterInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemRegVehicle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemGroupManager = New System.Windows.Forms.ToolStripMenuItem()
        Me.司机管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.车辆注册ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.出租叫车管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemMap = New System.Windows.Forms.ToolStripMenuItem()
        Me.放大ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.缩小ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.平移ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.箭头ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.增加线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.增加点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.测距ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.加文字ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.点管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.线管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.区域管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.显示全图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出地图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.打印地图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.区域查车ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.保存视图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除视图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemGisMonitor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemCommonCmd = New System.Windows.Forms.ToolStripMenuItem()
        Me.点名ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.参数查询ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.设置时间间隔ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.设置超速报警ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.取消报警ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.断油断电ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.修改车台IDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.修改车台IPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.发送信息ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.停车报警ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemMoreCmd = New System.Windows.Forms.ToolStripMenuItem()
        Me.摄像头命令ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.查看图像ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TakePhotoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.读取图片ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDistanceReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.扩展统计ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemMultiReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.扩展统计ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemLiuLiangJi = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemTransData = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.点报警ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.线报警ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.区域报警ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemZoneAlertReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemSortTable = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemTangCi = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemTangCiSql = New System.Windows.Forms.ToolStripMenuItem()
        Me.图片统计ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemEndServeDate = New System.Windows.Forms.ToolStripMenuItem()
        Me.详细信息报表ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMainTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemOnlineUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.产品说明ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.更新日志ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.参数设置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.更换皮肤ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMainWindowList = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimerClose = New System.Windows.Forms.Timer(Me.components)
        Me.DockPanelMain = New WeifenLuo.WinFormsUI.Docking.DockPanel()
        Me.TimerGetAdv = New System.Windows.Forms.Timer(Me.components)
        Me.TimerSendCmdSyn = New System.Windows.Forms.Timer(Me.components)
        Me.MyMenuStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'MyMenuStripMain
        '
        Me.MyMenuStripMain.AllowItemReorder = True
        Me.MyMenuStripMain.BackColor = System.Drawing.Color.WhiteSmoke
        Me.MyMenuStripMain.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MyMenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMainSystemManager, Me.打开窗口ToolStripMenuItem, Me.ToolStripMenuItemMap, Me.ToolStripMenuItemCommonCmd, Me.摄像头命令ToolStripMenuItem, Me.ToolStripMenuItemReport, Me.mnuMainTool, Me.mnuMainWindowList, Me.ToolStripMenuItem1})
        Me.MyMenuStripMain.Location = New System.Drawing.Point(0, 0)
        Me.MyMenuStripMain.MdiWindowListItem = Me.mnuMainWindowList
        Me.MyMenuStripMain.Name = "MyMenuStripMain"
        Me.MyMenuStripMain.ShowItemToolTips = True
        Me.MyMenuStripMain.Size = New System.Drawing.Size(783, 24)
        Me.MyMenuStripMain.TabIndex = 1
        Me.MyMenuStripMain.Text = "主菜单"
        '
        'mnuMainSystemManager
        '
        Me.mnuMainSystemManager.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mnuMainSystemManager.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.登陆ToolStripMenuItem, Me.ToolStripMenuItemModiUserName, Me.ToolStripMenuItemChangePwd, Me.ToolStripMenuItemDisconnect, Me.ToolStripSeparator1, Me.ToolStripMenuItemUserManager, Me.mnuMainSystemManagerExit})
        Me.mnuMainSystemManager.Name = "mnuMainSystemManager"
        Me.mnuMainSystemManager.Size = New System.Drawing.Size(65, 20)
        Me.mnuMainSystemManager.Text = "系统管理"
        '
        '登陆ToolStripMenuItem
        '
        Me.登陆ToolStripMenuItem.Name = "登陆ToolStripMenuItem"
        Me.登陆ToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.登陆ToolStripMenuItem.Text = My.Resources.Resources.strUserLogin
        '
        'ToolStripMenuItemModiUserName
        '
        Me.ToolStripMenuItemModiUserName.Name = "ToolStripMenuItemModiUserName"
        Me.ToolStripMenuItemModiUserName.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemModiUserName.Text = "修改用户名"
        '
        'ToolStripMenuItemChangePwd
        '
        Me.ToolStripMenuItemChangePwd.Name = "ToolStripMenuItemChangePwd"
        Me.ToolStripMenuItemChangePwd.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemChangePwd.Text = "修改密码"
        '
        'ToolStripMenuItemDisconnect
        '
        Me.ToolStripMenuItemDisconnect.Name = "ToolStripMenuItemDisconnect"
        Me.ToolStripMenuItemDisconnect.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemDisconnect.Text = "断开服务器"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(127, 6)
        '
        'ToolStripMenuItemUserManager
        '
        Me.ToolStripMenuItemUserManager.Name = "ToolStripMenuItemUserManager"
        Me.ToolStripMenuItemUserManager.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemUserManager.Text = "帐户管理"
        '
        'mnuMainSystemManagerExit
        '
        Me.mnuMainSystemManagerExit.Name = "mnuMainSystemManagerExit"
        Me.mnuMainSystemManagerExit.Size = New System.Drawing.Size(130, 22)
        Me.mnuMainSystemManagerExit.Text = "退出"
        '
        '打开窗口ToolStripMenuItem
        '
        Me.打开窗口ToolStripMenuItem.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.打开窗口ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemMonitor, Me.ToolStripMenuItemTrAck, Me.ToolStripMenuItem1VehicleList, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItemOneKeyNavi, Me.ToolStripMenuItemSearch, Me.ToolStripSeparator6, Me.ToolStripMenuItemCenterInfo, Me.ToolStripMenuItemRegVehicle, Me.ToolStripMenuItemGroupManager, Me.司机管理ToolStripMenuItem, Me.车辆注册ToolStripMenuItem, Me.出租叫车管理ToolStripMenuItem})
        Me.打开窗口ToolStripMenuItem.Name = "打开窗口ToolStripMenuItem"
        Me.打开窗口ToolStripMenuItem.Size = New System.Drawing.Size(65, 20)
        Me.打开窗口ToolStripMenuItem.Text = "监控管理"
        '
        'ToolStripMenuItemMonitor
        '
        Me.ToolStripMenuItemMonitor.Name = "ToolStripMenuItemMonitor"
        Me.ToolStripMenuItemMonitor.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemMonitor.Text = "实时监控"
        '
        'ToolStripMenuItemTrAck
        '
        Me.ToolStripMenuItemTrAck.Name = "ToolStripMenuItemTrAck"
        Me.ToolStripMenuItemTrAck.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemTrAck.Text = "轨迹回放"
        '
        'ToolStripMenuItem1VehicleList
        '
        Me.ToolStripMenuItem1VehicleList.Name = "ToolStripMenuItem1VehicleList"
        Me.ToolStripMenuItem1VehicleList.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem1VehicleList.Text = "车辆列表"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem2.Text = "状态列表"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem3.Text = "导航"
        '
        'ToolStripMenuItemOneKeyNavi
        '
        Me.ToolStripMenuItemOneKeyNavi.Name = "ToolStripMenuItemOneKeyNavi"
        Me.ToolStripMenuItemOneKeyNavi.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemOneKeyNavi.Text = "一键导航"
        '
        'ToolStripMenuItemSearch
        '
        Me.ToolStripMenuItemSearch.Name = "ToolStripMenuItemSearch"
        Me.ToolStripMenuItemSearch.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemSearch.Text = "地物查询"
        Me.ToolStripMenuItemSearch.Visible = False
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(149, 6)
        '
        'ToolStripMenuItemCenterInfo
        '
        Me.ToolStripMenuItemCenterInfo.Name = "ToolStripMenuItemCenterInfo"
        Me.ToolStripMenuItemCenterInfo.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemCenterInfo.Text = "查看中心"
        '
        'ToolStripMenuItemRegVehicle
        '
        Me.ToolStripMenuItemRegVehicle.Name = "ToolStripMenuItemRegVehicle"
        Me.ToolStripMenuItemRegVehicle.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemRegVehicle.Text = "车辆注册管理"
        '
        'ToolStripMenuItemGroupManager
        '
        Me.ToolStripMenuItemGroupManager.Name = "ToolStripMenuItemGroupManager"
        Me.ToolStripMenuItemGroupManager.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemGroupManager.Text = "分组管理"
        '
        '司机管理ToolStripMenuItem
        '
        Me.司机管理ToolStripMenuItem.Name = "司机管理ToolStripMenuItem"
        Me.司机管理ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.司机管理ToolStripMenuItem.Text = "司机管理"
        '
        '车辆注册ToolStripMenuItem
        '
        Me.车辆注册ToolStripMenuItem.Name = "车辆注册ToolStripMenuItem"
        Me.车辆注册ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.车辆注册ToolStripMenuItem.Text = "车辆信息管理"
        '
        '出租叫车管理ToolStripMenuItem
        '
        Me.出租叫车管理ToolStripMenuItem.Name = "出租叫车管理ToolStripMenuItem"
        Me.出租叫车管理ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.出租叫车管理ToolStripMenuItem.Text = "出租叫车管理"
        '
        'ToolStripMenuItemMap
        '
        Me.ToolStripMenuItemMap.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ToolStripMenuItemMap.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.放大ToolStripMenuItem, Me.缩小ToolStripMenuItem, Me.平移ToolStripMenuItem, Me.箭头ToolStripMenuItem, Me.ToolStripSeparator2, Me.增加线ToolStripMenuItem, Me.增加点ToolStripMenuItem, Me.测距ToolStripMenuItem, Me.加文字ToolStripMenuItem, Me.ToolStripMenuItem4, Me.ToolStripSeparator7, Me.显示全图ToolStripMenuItem, Me.导出地图ToolStripMenuItem, Me.打印地图ToolStripMenuItem, Me.ToolStripSeparator8, Me.区域查车ToolStripMenuItem, Me.ToolStripSeparator9, Me.保存视图ToolStripMenuItem, Me.删除视图ToolStripMenuItem, Me.ToolStripSeparator10, Me.ToolStripMenuItemGisMonitor})
        Me.ToolStripMenuItemMap.Name = "ToolStripMenuItemMap"
        Me.ToolStripMenuItemMap.Size = New System.Drawing.Size(65, 20)
        Me.ToolStripMenuItemMap.Text = "地图操作"
        '
        '放大ToolStripMenuItem
        '
        Me.放大ToolStripMenuItem.Name = "放大ToolStripMenuItem"
        Me.放大ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.放大ToolStripMenuItem.Text = "放大"
        '
        '缩小ToolStripMenuItem
        '
        Me.缩小ToolStripMenuItem.Name = "缩小ToolStripMenuItem"
        Me.缩小ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.缩小ToolStripMenuItem.Text = "缩小"
        '
        '平移ToolStripMenuItem
        '
        Me.平移ToolStripMenuItem.Name = "平移ToolStripMenuItem"
        Me.平移ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.平移ToolStripMenuItem.Text = "平移"
        '
        '箭头ToolStripMenuItem
        '
        Me.箭头ToolStripMenuItem.Name = "箭头ToolStripMenuItem"
        Me.箭头ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.箭头ToolStripMenuItem.Text = "箭头"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(151, 6)
        '
        '增加线ToolStripMenuItem
        '
        Me.增加线ToolStripMenuItem.Name = "增加线ToolStripMenuItem"
        Me.增加线ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.增加线ToolStripMenuItem.Text = "增加线"
        '
        '增加点ToolStripMenuItem
        '
        Me.增加点ToolStripMenuItem.Name = "增加点ToolStripMenuItem"
        Me.增加点ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.增加点ToolStripMenuItem.Text = "增加点"
        '
        '测距ToolStripMenuItem
        '
        Me.测距ToolStripMenuItem.Name = "测距ToolStripMenuItem"
        Me.测距ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.测距ToolStripMenuItem.Text = "测距"
        '
        '加文字ToolStripMenuItem
        '
        Me.加文字ToolStripMenuItem.Name = "加文字ToolStripMenuItem"
        Me.加文字ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.加文字ToolStripMenuItem.Text = "加文字"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.点管理ToolStripMenuItem, Me.线管理ToolStripMenuItem, Me.区域管理ToolStripMenuItem})
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItem4.Text = "管理"
        '
        '点管理ToolStripMenuItem
        '
        Me.点管理ToolStripMenuItem.Name = "点管理ToolStripMenuItem"
        Me.点管理ToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.点管理ToolStripMenuItem.Text = "点管理"
        '
        '线管理ToolStripMenuItem
        '
        Me.线管理ToolStripMenuItem.Name = "线管理ToolStripMenuItem"
        Me.线管理ToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.线管理ToolStripMenuItem.Text = "线管理"
        '
        '区域管理ToolStripMenuItem
        '
        Me.区域管理ToolStripMenuItem.Name = "区域管理ToolStripMenuItem"
        Me.区域管理ToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.区域管理ToolStripMenuItem.Text = "区域管理"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(151, 6)
        '
        '显示全图ToolStripMenuItem
        '
        Me.显示全图ToolStripMenuItem.Name = "显示全图ToolStripMenuItem"
        Me.显示全图ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.显示全图ToolStripMenuItem.Text = "显示全图"
        '
        '导出地图ToolStripMenuItem
        '
        Me.导出地图ToolStripMenuItem.Name = "导出地图ToolStripMenuItem"
        Me.导出地图ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.导出地图ToolStripMenuItem.Text = "导出地图"
        '
        '打印地图ToolStripMenuItem
        '
        Me.打印地图ToolStripMenuItem.Name = "打印地图ToolStripMenuItem"
        Me.打印地图ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.打印地图ToolStripMenuItem.Text = "打印地图"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(151, 6)
        '
        '区域查车ToolStripMenuItem
        '
        Me.区域查车ToolStripMenuItem.Name = "区域查车ToolStripMenuItem"
        Me.区域查车ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.区域查车ToolStripMenuItem.Text = "区域查车"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(151, 6)
        '
        '保存视图ToolStripMenuItem
        '
        Me.保存视图ToolStripMenuItem.Name = "保存视图ToolStripMenuItem"
        Me.保存视图ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.保存视图ToolStripMenuItem.Text = "保存视图"
        '
        '删除视图ToolStripMenuItem
        '
        Me.删除视图ToolStripMenuItem.Name = "删除视图ToolStripMenuItem"
        Me.删除视图ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.删除视图ToolStripMenuItem.Text = "删除视图"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(151, 6)
        '
        'ToolStripMenuItemGisMonitor
        '
        Me.ToolStripMenuItemGisMonitor.CheckOnClick = True
        Me.ToolStripMenuItemGisMonitor.Name = "ToolStripMenuItemGisMonitor"
        Me.ToolStripMenuItemGisMonitor.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItemGisMonitor.Text = "实时监控工具条"
        '
        'ToolStripMenuItemCommonCmd
        '
        Me.ToolStripMenuItemCommonCmd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.点名ToolStripMenuItem, Me.参数查询ToolStripMenuItem, Me.设置时间间隔ToolStripMenuItem, Me.设置超速报警ToolStripMenuItem, Me.取消报警ToolStripMenuItem, Me.断油断电ToolStripMenuItem, Me.修改车台IDToolStripMenuItem, Me.修改车台IPToolStripMenuItem, Me.发送信息ToolStripMenuItem, Me.停车报警ToolStripMenuItem, Me.ToolStripSeparator5, Me.ToolStripMenuItemMoreCmd})
        Me.ToolStripMenuItemCommonCmd.Name = "ToolStripMenuItemCommonCmd"
        Me.ToolStripMenuItemCommonCmd.Size = New System.Drawing.Size(65, 20)
        Me.ToolStripMenuItemCommonCmd.Text = "通用命令"
        '
        '点名ToolStripMenuItem
        '
        Me.点名ToolStripMenuItem.Name = "点名ToolStripMenuItem"
        Me.点名ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.点名ToolStripMenuItem.Text = "点名"
        '
        '参数查询ToolStripMenuItem
        '
        Me.参数查询ToolStripMenuItem.Name = "参数查询ToolStripMenuItem"
        Me.参数查询ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.参数查询ToolStripMenuItem.Text = "参数查询"
        '
        '设置时间间隔ToolStripMenuItem
        '
        Me.设置时间间隔ToolStripMenuItem.Name = "设置时间间隔ToolStripMenuItem"
        Me.设置时间间隔ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.设置时间间隔ToolStripMenuItem.Text = "设置时间间隔"
        '
        '设置超速报警ToolStripMenuItem
        '
        Me.设置超速报警ToolStripMenuItem.Name = "设置超速报警ToolStripMenuItem"
        Me.设置超速报警ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.设置超速报警ToolStripMenuItem.Text = "设置超速报警"
        '
        '取消报警ToolStripMenuItem
        '
        Me.取消报警ToolStripMenuItem.Name = "取消报警ToolStripMenuItem"
        Me.取消报警ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.取消报警ToolStripMenuItem.Text = "取消报警"
        '
        '断油断电ToolStripMenuItem
        '
        Me.断油断电ToolStripMenuItem.Name = "断油断电ToolStripMenuItem"
        Me.断油断电ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.断油断电ToolStripMenuItem.Text = "断油断电"
        '
        '修改车台IDToolStripMenuItem
        '
        Me.修改车台IDToolStripMenuItem.Name = "修改车台IDToolStripMenuItem"
        Me.修改车台IDToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.修改车台IDToolStripMenuItem.Text = "修改车台ID"
        '
        '修改车台IPToolStripMenuItem
        '
        Me.修改车台IPToolStripMenuItem.Name = "修改车台IPToolStripMenuItem"
        Me.修改车台IPToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.修改车台IPToolStripMenuItem.Text = "修改车台IP"
        '
        '发送信息ToolStripMenuItem
        '
        Me.发送信息ToolStripMenuItem.Name = "发送信息ToolStripMenuItem"
        Me.发送信息ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.发送信息ToolStripMenuItem.Text = "发送信息"
        '
        '停车报警ToolStripMenuItem
        '
        Me.停车报警ToolStripMenuItem.Name = "停车报警ToolStripMenuItem"
        Me.停车报警ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.停车报警ToolStripMenuItem.Text = "停车报警"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(149, 6)
        '
        'ToolStripMenuItemMoreCmd
        '
        Me.ToolStripMenuItemMoreCmd.Name = "ToolStripMenuItemMoreCmd"
        Me.ToolStripMenuItemMoreCmd.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemMoreCmd.Text = "更多命令"
        '
        '摄像头命令ToolStripMenuItem
        '
        Me.摄像头命令ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.查看图像ToolStripMenuItem, Me.TakePhotoToolStripMenuItem, Me.读取图片ToolStripMenuItem})
        Me.摄像头命令ToolStripMenuItem.Name = "摄像头命令ToolStripMenuItem"
        Me.摄像头命令ToolStripMenuItem.Size = New System.Drawing.Size(77, 20)
        Me.摄像头命令ToolStripMenuItem.Text = "摄像头命令"
        '
        '查看图像ToolStripMenuItem
        '
        Me.查看图像ToolStripMenuItem.Name = "查看图像ToolStripMenuItem"
        Me.查看图像ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.查看图像ToolStripMenuItem.Text = "查看图像"
        '
        'TakePhotoToolStripMenuItem
        '
        Me.TakePhotoToolStripMenuItem.Name = "TakePhotoToolStripMenuItem"
        Me.TakePhotoToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.TakePhotoToolStripMenuItem.Text = "拍摄图片"
        '
        '读取图片ToolStripMenuItem
        '
        Me.读取图片ToolStripMenuItem.Name = "读取图片ToolStripMenuItem"
        Me.读取图片ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.读取图片ToolStripMenuItem.Text = "读取图片"
        '
        'ToolStripMenuItemReport
        '
        Me.ToolStripMenuItemReport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemDistanceReport, Me.扩展统计ToolStripMenuItem, Me.ToolStripMenuItemMultiReport, Me.扩展统计ToolStripMenuItem1, Me.ToolStripMenuItemLiuLiangJi, Me.ToolStripMenuItem5, Me.ToolStripMenuItemTransData, Me.ToolStripSeparator11, Me.点报警ToolStripMenuItem, Me.线报警ToolStripMenuItem, Me.区域报警ToolStripMenuItem, Me.ToolStripMenuItemZoneAlertReport, Me.ToolStripSeparator12, Me.ToolStripMenuItemSortTable, Me.ToolStripMenuItemTangCi, Me.ToolStripMenuItemTangCiSql, Me.图片统计ToolStripMenuItem, Me.ToolStripMenuItemEndServeDate, Me.详细信息报表ToolStripMenuItem})
        Me.ToolStripMenuItemReport.Name = "ToolStripMenuItemReport"
        Me.ToolStripMenuItemReport.Size = New System.Drawing.Size(65, 20)
        Me.ToolStripMenuItemReport.Text = "统计报表"
        '
        'ToolStripMenuItemDistanceReport
        '
        Me.ToolStripMenuItemDistanceReport.Name = "ToolStripMenuItemDistanceReport"
        Me.ToolStripMenuItemDistanceReport.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemDistanceReport.Text = "通用统计"
        '
        '扩展统计ToolStripMenuItem
        '
        Me.扩展统计ToolStripMenuItem.Name = "扩展统计ToolStripMenuItem"
        Me.扩展统计ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.扩展统计ToolStripMenuItem.Text = "精确统计"
        '
        'ToolStripMenuItemMultiReport
        '
        Me.ToolStripMenuItemMultiReport.Name = "ToolStripMenuItemMultiReport"
        Me.ToolStripMenuItemMultiReport.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemMultiReport.Text = "综合统计"
        '
        '扩展统计ToolStripMenuItem1
        '
        Me.扩展统计ToolStripMenuItem1.Name = "扩展统计ToolStripMenuItem1"
        Me.扩展统计ToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.扩展统计ToolStripMenuItem1.Text = "扩展统计"
        '
        'ToolStripMenuItemLiuLiangJi
        '
        Me.ToolStripMenuItemLiuLiangJi.Name = "ToolStripMenuItemLiuLiangJi"
        Me.ToolStripMenuItemLiuLiangJi.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemLiuLiangJi.Text = "流量计统计"
        Me.ToolStripMenuItemLiuLiangJi.Visible = False
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem5.Text = "终端里程统计"
        '
        'ToolStripMenuItemTransData
        '
        Me.ToolStripMenuItemTransData.Name = "ToolStripMenuItemTransData"
        Me.ToolStripMenuItemTransData.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemTransData.Text = "透传数据"
        Me.ToolStripMenuItemTransData.Visible = False
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(149, 6)
        '
        '点报警ToolStripMenuItem
        '
        Me.点报警ToolStripMenuItem.Name = "点报警ToolStripMenuItem"
        Me.点报警ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.点报警ToolStripMenuItem.Text = "点报警"
        Me.点报警ToolStripMenuItem.Visible = False
        '
        '线报警ToolStripMenuItem
        '
        Me.线报警ToolStripMenuItem.Name = "线报警ToolStripMenuItem"
        Me.线报警ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.线报警ToolStripMenuItem.Text = "线报警"
        Me.线报警ToolStripMenuItem.Visible = False
        '
        '区域报警ToolStripMenuItem
        '
        Me.区域报警ToolStripMenuItem.Name = "区域报警ToolStripMenuItem"
        Me.区域报警ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.区域报警ToolStripMenuItem.Text = "区域报警"
        Me.区域报警ToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItemZoneAlertReport
        '
        Me.ToolStripMenuItemZoneAlertReport.Name = "ToolStripMenuItemZoneAlertReport"
        Me.ToolStripMenuItemZoneAlertReport.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemZoneAlertReport.Text = "区域报警统计"
        Me.ToolStripMenuItemZoneAlertReport.Visible = False
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(149, 6)
        '
        'ToolStripMenuItemSortTable
        '
        Me.ToolStripMenuItemSortTable.Name = "ToolStripMenuItemSortTable"
        Me.ToolStripMenuItemSortTable.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemSortTable.Text = "进出站列表"
        Me.ToolStripMenuItemSortTable.Visible = False
        '
        'ToolStripMenuItemTangCi
        '
        Me.ToolStripMenuItemTangCi.Name = "ToolStripMenuItemTangCi"
        Me.ToolStripMenuItemTangCi.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemTangCi.Text = "趟次管理"
        Me.ToolStripMenuItemTangCi.Visible = False
        '
        'ToolStripMenuItemTangCiSql
        '
        Me.ToolStripMenuItemTangCiSql.Name = "ToolStripMenuItemTangCiSql"
        Me.ToolStripMenuItemTangCiSql.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemTangCiSql.Text = "趟次信息查询"
        Me.ToolStripMenuItemTangCiSql.Visible = False
        '
        '图片统计ToolStripMenuItem
        '
        Me.图片统计ToolStripMenuItem.Name = "图片统计ToolStripMenuItem"
        Me.图片统计ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.图片统计ToolStripMenuItem.Text = "图片统计"
        '
        'ToolStripMenuItemEndServeDate
        '
        Me.ToolStripMenuItemEndServeDate.Name = "ToolStripMenuItemEndServeDate"
        Me.ToolStripMenuItemEndServeDate.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemEndServeDate.Text = "到期车辆"
        '
        '详细信息报表ToolStripMenuItem
        '
        Me.详细信息报表ToolStripMenuItem.Name = "详细信息报表ToolStripMenuItem"
        Me.详细信息报表ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.详细信息报表ToolStripMenuItem.Text = "详细信息报表"
        '
        'mnuMainTool
        '
        Me.mnuMainTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemOnlineUpdate, Me.产品说明ToolStripMenuItem, Me.更新日志ToolStripMenuItem, Me.ToolStripSeparator4, Me.参数设置ToolStripMenuItem, Me.更换皮肤ToolStripMenuItem})
        Me.mnuMainTool.Name = "mnuMainTool"
        Me.mnuMainTool.Size = New System.Drawing.Size(41, 20)
        Me.mnuMainTool.Text = My.Resources.Resources.strTool
        '
        'ToolStripMenuItemOnlineUpdate
        '
        Me.ToolStripMenuItemOnlineUpdate.Name = "ToolStripMenuItemOnlineUpdate"
        Me.ToolStripMenuItemOnlineUpdate.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemOnlineUpdate.Text = "在线升级"
        '
        '产品说明ToolStripMenuItem
        '
        Me.产品说明ToolStripMenuItem.Name = "产品说明ToolStripMenuItem"
        Me.产品说明ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.产品说明ToolStripMenuItem.Text = "产品说明"
        '
        '更新日志ToolStripMenuItem
        '
        Me.更新日志ToolStripMenuItem.Name = "更新日志ToolStripMenuItem"
        Me.更新日志ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.更新日志ToolStripMenuItem.Text = "更新日志"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(149, 6)
        '
        '参数设置ToolStripMenuItem
        '
        Me.参数设置ToolStripMenuItem.Name = "参数设置ToolStripMenuItem"
        Me.参数设置ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.参数设置ToolStripMenuItem.Text = "参数设置"
        '
        '更换皮肤ToolStripMenuItem
        '
        Me.更换皮肤ToolStripMenuItem.Enabled = False
        Me.更换皮肤ToolStripMenuItem.Name = "更换皮肤ToolStripMenuItem"
        Me.更换皮肤ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.更换皮肤ToolStripMenuItem.Text = "更换皮肤"
        '
        'mnuMainWindowList
        '
        Me.mnuMainWindowList.BackColor = System.Drawing.Color.Transparent
        Me.mnuMainWindowList.Name = "mnuMainWindowList"
        Me.mnuMainWindowList.Size = New System.Drawing.Size(41, 20)
        Me.mnuMainWindowList.Text = "窗口"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(12, 20)
        '
        'TimerClose
        '
        '
        'DockPanelMain
        '
        Me.DockPanelMain.BackColor = System.Drawing.Color.Transparent
        Me.DockPanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DockPanelMain.DockLeftPortion = 0.2R
        Me.DockPanelMain.Location = New System.Drawing.Point(0, 24)
        Me.DockPanelMain.Name = "DockPanelMain"
        Me.DockPanelMain.Size = New System.Drawing.Size(783, 476)
        DockPanelGradient1.EndColor = System.Drawing.SystemColors.ControlLight
        DockPanelGradient1.StartColor = System.Drawing.SystemColors.ControlLight
        AutoHideStripSkin1.DockStripGradient = DockPanelGradient1
        TabGradient1.EndColor = System.Drawing.SystemColors.Control
        TabGradient1.StartColor = System.Drawing.SystemColors.Control
        TabGradient1.TextColor = System.Drawing.SystemColors.ControlDarkDark
        AutoHideStripSkin1.TabGradient = TabGradient1
        AutoHideStripSkin1.TextFont = New System.Drawing.Font("宋体", 9.0!)
        DockPanelSkin1.AutoHideStripSkin = AutoHideStripSkin1
        TabGradient2.EndColor = System.Drawing.SystemColors.ControlLightLight
        TabGradient2.StartColor = System.Drawing.SystemColors.ControlLightLight
        TabGradient2.TextColor = System.Drawing.SystemColors.ControlText
        DockPaneStripGradient1.ActiveTabGradient = TabGradient2
        DockPanelGradient2.EndColor = System.Drawing.SystemColors.Control
        DockPanelGradient2.StartColor = System.Drawing.SystemColors.Control
        DockPaneStripGradient1.DockStripGradient = DockPanelGradient2
        TabGradient3.EndColor = System.Drawing.SystemColors.ControlLight
        TabGradient3.StartColor = System.Drawing.SystemColors.ControlLight
        TabGradient3.TextColor = System.Drawing.SystemColors.ControlText
        DockPaneStripGradient1.InactiveTabGradient = TabGradient3
        DockPaneStripSkin1.DocumentGradient = DockPaneStripGradient1
        DockPaneStripSkin1.TextFont = New System.Drawing.Font("宋体", 9.0!)
        TabGradient4.EndColor = System.Drawing.SystemColors.ActiveCaption
        TabGradient4.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        TabGradient4.StartColor = System.Drawing.SystemColors.GradientActiveCaption
        TabGradient4.TextColor = System.Drawing.SystemColors.ActiveCaptionText
        DockPaneStripToolWindowGradient1.ActiveCaptionGradient = TabGradient4
        TabGradient5.EndColor = System.Drawing.SystemColors.Control
        TabGradient5.StartColor = System.Drawing.SystemColors.Control
        TabGradient5.TextColor = System.Drawing.SystemColors.ControlText
        DockPaneStripToolWindowGradient1.ActiveTabGradient = TabGradient5
        DockPanelGradient3.EndColor = System.Drawing.SystemColors.ControlLight
        DockPanelGradient3.StartColor = System.Drawing.SystemColors.ControlLight
        DockPaneStripToolWindowGradient1.DockStripGradient = DockPanelGradient3
        TabGradient6.EndColor = System.Drawing.SystemColors.InactiveCaption
        TabGradient6.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        TabGradient6.StartColor = System.Drawing.SystemColors.GradientInactiveCaption
        TabGradient6.TextColor = System.Drawing.SystemColors.InactiveCaptionText
        DockPaneStripToolWindowGradient1.InactiveCaptionGradient = TabGradient6
        TabGradient7.EndColor = System.Drawing.Color.Transparent
        TabGradient7.StartColor = System.Drawing.Color.Transparent
        TabGradient7.TextColor = System.Drawing.SystemColors.ControlDarkDark
        DockPaneStripToolWindowGradient1.InactiveTabGradient = TabGradient7
        DockPaneStripSkin1.ToolWindowGradient = DockPaneStripToolWindowGradient1
        DockPanelSkin1.DockPaneStripSkin = DockPaneStripSkin1
        Me.DockPanelMain.Theme = New ClassDockTheme(Me.DockPanelMain.Theme, DockPanelSkin1)
        Me.DockPanelMain.TabIndex = 8
        '
        'TimerGetAdv
        '
        Me.TimerGetAdv.Enabled = True
        Me.TimerGetAdv.Interval = 360000
        '
        'TimerSendCmdSyn
        '
        Me.TimerSendCmdSyn.Enabled = True
        Me.TimerSendCmdSyn.Interval = 1000
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(783, 500)
        Me.CloseButton = False
        Me.Controls.Add(Me.DockPanelMain)
        Me.Controls.Add(Me.MyMenuStripMain)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MyMenuStripMain
        Me.Name = "FrmMain"
        Me.TabText = "GPS监控系统"
        Me.Text = "GPS监控系统"
        Me.TransparencyKey = System.Drawing.Color.White
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MyMenuStripMain.ResumeLayout(False)
        Me.MyMenuStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
