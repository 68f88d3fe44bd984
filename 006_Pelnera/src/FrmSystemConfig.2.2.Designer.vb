Partial Class FrmSystemConfig
    Inherits WindowsControlLibrary.MyControls.YWinForm

    'NOTE: 以下过程是 Windows 窗体设计器所必需的
    'You can modify it using the Windows Form designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSystemConfig))
        Me.UserControlSoundPlayerMoving = New WindowsControlLibrary.UserControlSoundPlayer()
        Me.UserControlSoundPlayerOverSpeed = New WindowsControlLibrary.UserControlSoundPlayer()
        Me.UserControlSoundPlayerPowerCut = New WindowsControlLibrary.UserControlSoundPlayer()
        Me.UserControlSoundPlayerEmergency = New WindowsControlLibrary.UserControlSoundPlayer()
        Me.UserControlSoundPlayerOffLine = New WindowsControlLibrary.UserControlSoundPlayer()
        Me.UserControlSoundPlayerOnline = New WindowsControlLibrary.UserControlSoundPlayer()
        Me.GroupBoxCarConfig = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.CheckBoxCloseTipBaloon = New System.Windows.Forms.CheckBox()
        Me.MaskedTextBoxTotalRefreshTime = New System.Windows.Forms.MaskedTextBox()
        Me.LabelTotalRefreshTime = New System.Windows.Forms.Label()
        Me.LabelSingleDisplayTime = New System.Windows.Forms.Label()
        Me.MaskedTextBoxSingleDisplayTime = New System.Windows.Forms.MaskedTextBox()
        Me.CheckBoxAutoSaveAlertImage = New System.Windows.Forms.CheckBox()
        Me.LabelAutoTakeScree = New System.Windows.Forms.Label()
        Me.MaskedTextBoxAutoTakeScreen = New System.Windows.Forms.MaskedTextBox()
        Me.CheckBoxAutoTakeScreen = New System.Windows.Forms.CheckBox()
        Me.CheckBoxZeroRefresh = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAlertCenter = New System.Windows.Forms.CheckBox()
        Me.CheckBoxIsVnoAlwaysDisplayed = New System.Windows.Forms.CheckBox()
        Me.UserControlIPAddr1 = New WindowsControlLibrary.UserControlIPAddr()
        Me.txtServerConfigPort = New System.Windows.Forms.MaskedTextBox()
        Me.lblServerConfigPort = New WindowsControlLibrary.MyControls.YLabel()
        Me.lblServerConfigIp = New WindowsControlLibrary.MyControls.YLabel()
        Me.CheckBoxIsCheckLoadon = New System.Windows.Forms.CheckBox()
        Me.CheckBoxExtendReportTemp = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNormalOilReportByTime = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOilCorrect = New System.Windows.Forms.CheckBox()
        Me.CheckBoxExitClr = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOilPercent = New System.Windows.Forms.CheckBox()
        Me.CheckBoxShowCheckAll = New System.Windows.Forms.CheckBox()
        Me.CheckBoxShowDailyReport = New System.Windows.Forms.CheckBox()
        Me.CheckBoxVehicleTree = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMonitorTool = New System.Windows.Forms.CheckBox()
        Me.TextBoxUserName = New System.Windows.Forms.TextBox()
        Me.LabelUserName = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxAppTitle = New System.Windows.Forms.TextBox()
        Me.LabelAppTitle = New WindowsControlLibrary.MyControls.YLabel()
        Me.CheckBoxMsgPop = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAlertPop = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOfflinePop = New System.Windows.Forms.CheckBox()
        Me.GroupBoxAlertDisplay = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.CheckBoxGateWayAlert = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPowerCutAlert = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOverSpeedAlert = New System.Windows.Forms.CheckBox()
        Me.CheckBoxEmergentAlert = New System.Windows.Forms.CheckBox()
        Me.GroupBoxLoadOn = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.LabelLoadOnHeader = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelLoadOnTrue = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxLoadOnStOP = New System.Windows.Forms.TextBox()
        Me.LabelLoadOnFalse = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelLoadOnStop = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxLoadOnHeader = New System.Windows.Forms.TextBox()
        Me.TextBoxLoadOnFalse = New System.Windows.Forms.TextBox()
        Me.TextBoxLoadOnTrue = New System.Windows.Forms.TextBox()
        Me.GroupBoxInterval = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RadioButtonIntervalDisplayBoolean = New System.Windows.Forms.RadioButton()
        Me.RadioButtonIntervalDisplayOri = New System.Windows.Forms.RadioButton()
        Me.RadioButtonIntervalDisable = New System.Windows.Forms.RadioButton()
        Me.TextBoxInterval = New System.Windows.Forms.TextBox()
        Me.LabelInterval = New WindowsControlLibrary.MyControls.YLabel()
        Me.UserControlDisplayMonitor1 = New WindowsControlLibrary.UserControlDisplayMonitor()
        Me.GroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.MaskedTextBoxFilterCount = New System.Windows.Forms.MaskedTextBox()
        Me.LabelFilterCount = New System.Windows.Forms.Label()
        Me.UserControlOilSpeedGateMain = New WindowsControlLibrary.UserControlOilSpeedGate()
        Me.UserControlUserConfigAltitude = New WindowsControlLibrary.UserControlUserConfig()
        Me.UserControlUserConfigVoltage = New WindowsControlLibrary.UserControlUserConfig()
        Me.ButtonSaveConfig = New WindowsControlLibrary.MyControls.YNButton()
        Me.ToolTipSystemConfig = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.TabControlSystemConfig = New WindowsControlLibrary.MyControls.YTabControl()
        Me.ClassMyTabPageSoundConfig = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.ClassMyTabPageCarConfig = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel2 = New WindowsControlLibrary.MyControls.YPanel()
        Me.ClassMyTabPageServerConfig = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel3 = New WindowsControlLibrary.MyControls.YPanel()
        Me.YGroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.MaskedTextBoxSearchMinRadius = New System.Windows.Forms.MaskedTextBox()
        Me.LabelSearchRadius = New System.Windows.Forms.Label()
        Me.TextBoxDomain = New System.Windows.Forms.TextBox()
        Me.YLabelDomain = New WindowsControlLibrary.MyControls.YLabel()
        Me.YLabel1 = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxServiceAddr = New System.Windows.Forms.TextBox()
        Me.YLabelServiceAddr = New WindowsControlLibrary.MyControls.YLabel()
        Me.Label3GMemo = New System.Windows.Forms.Label()
        Me.TextBox3GCall = New System.Windows.Forms.TextBox()
        Me.Label3GCall = New System.Windows.Forms.Label()
        Me.ClassMyTabPageAppTitle = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel4 = New WindowsControlLibrary.MyControls.YPanel()
        Me.YGroupBox2 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.CheckBoxIsPopupPhoto = New System.Windows.Forms.CheckBox()
        Me.ClassMyTabPagePopup = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel5 = New WindowsControlLibrary.MyControls.YPanel()
        Me.YGroupBox3 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.MaskedTextBoxEmergencyPhone = New System.Windows.Forms.MaskedTextBox()
        Me.YLabelEmgencyPhone = New WindowsControlLibrary.MyControls.YLabel()
        Me.CheckBoxIsPopupEmergyAlert = New System.Windows.Forms.CheckBox()
        Me.TabPageAlertDisplay = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel6 = New WindowsControlLibrary.MyControls.YPanel()
        Me.TabItem2 = New WindowsControlLibrary.MyControls.YTabPage()
        Me.ClassMyTabPageCfgMe = New WindowsControlLibrary.MyControls.YPanel()
        Me.ClassMyTabPageMonitorCfg = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel8 = New WindowsControlLibrary.MyControls.YPanel()
        Me.ClassMyTabPageReportSet = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel7 = New WindowsControlLibrary.MyControls.YPanel()
        Me.ClassMyTabPageUserConfig2 = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel9 = New WindowsControlLibrary.MyControls.YPanel()
        Me.YGroupBox4 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.TabPageVoiceBox = New System.Windows.Forms.TabPage()
        Me.YGroupBoxVoiceBox = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.YLabelVoiceBoxFileSavePath = New WindowsControlLibrary.MyControls.YLabel()
        Me.YnButtonOpenVoiceBoxWav = New WindowsControlLibrary.MyControls.YNButton()
        Me.TextBoxVoiceBoxWavePath = New System.Windows.Forms.TextBox()
        Me.YLabel2 = New WindowsControlLibrary.MyControls.YLabel()
        Me.CheckBoxIsOpenVoiceBox = New System.Windows.Forms.CheckBox()
        Me.PanelEx2 = New WindowsControlLibrary.MyControls.YPanel()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.MaskedTextBoxSearchMaxRadius = New System.Windows.Forms.MaskedTextBox()
        Me.LabelSplitter = New System.Windows.Forms.Label()
        Me.LabelSearchMinVehicleCount = New System.Windows.Forms.Label()
        Me.MaskedTextBoxSearchMinVehicleCount = New System.Windows.Forms.MaskedTextBox()
        Me.GroupBoxCarConfig.SuspendLayout()
        Me.GroupBoxAlertDisplay.SuspendLayout()
        Me.GroupBoxLoadOn.SuspendLayout()
        Me.GroupBoxInterval.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControlSystemConfig.SuspendLayout()
        Me.ClassMyTabPageSoundConfig.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ClassMyTabPageCarConfig.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ClassMyTabPageServerConfig.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.YGroupBox1.SuspendLayout()
        Me.ClassMyTabPageAppTitle.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.YGroupBox2.SuspendLayout()
        Me.ClassMyTabPagePopup.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.YGroupBox3.SuspendLayout()
        Me.TabPageAlertDisplay.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.TabItem2.SuspendLayout()
        Me.ClassMyTabPageCfgMe.SuspendLayout()
        Me.ClassMyTabPageMonitorCfg.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.ClassMyTabPageReportSet.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.ClassMyTabPageUserConfig2.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.YGroupBox4.SuspendLayout()
        Me.TabPageVoiceBox.SuspendLayout()
        Me.YGroupBoxVoiceBox.SuspendLayout()
        Me.PanelEx2.SuspendLayout()
        Me.SuspendLayout()
        '
        'UserControlSoundPlayerMoving
        '
        Me.UserControlSoundPlayerMoving.BackColor = System.Drawing.Color.Transparent
        Me.UserControlSoundPlayerMoving.Location = New System.Drawing.Point(0, 178)
        Me.UserControlSoundPlayerMoving.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlSoundPlayerMoving.Name = "UserControlSoundPlayerMoving"
        Me.UserControlSoundPlayerMoving.Size = New System.Drawing.Size(353, 36)
        Me.UserControlSoundPlayerMoving.TabIndex = 36
        '
        'UserControlSoundPlayerOverSpeed
        '
        Me.UserControlSoundPlayerOverSpeed.BackColor = System.Drawing.Color.Transparent
        Me.UserControlSoundPlayerOverSpeed.Location = New System.Drawing.Point(0, 144)
        Me.UserControlSoundPlayerOverSpeed.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlSoundPlayerOverSpeed.Name = "UserControlSoundPlayerOverSpeed"
        Me.UserControlSoundPlayerOverSpeed.Size = New System.Drawing.Size(362, 36)
        Me.UserControlSoundPlayerOverSpeed.TabIndex = 35
        '
        'UserControlSoundPlayerPowerCut
        '
        Me.UserControlSoundPlayerPowerCut.BackColor = System.Drawing.Color.Transparent
        Me.UserControlSoundPlayerPowerCut.Location = New System.Drawing.Point(0, 109)
        Me.UserControlSoundPlayerPowerCut.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlSoundPlayerPowerCut.Name = "UserControlSoundPlayerPowerCut"
        Me.UserControlSoundPlayerPowerCut.Size = New System.Drawing.Size(362, 36)
        Me.UserControlSoundPlayerPowerCut.TabIndex = 34
        '
        'UserControlSoundPlayerEmergency
        '
        Me.UserControlSoundPlayerEmergency.BackColor = System.Drawing.Color.Transparent
        Me.UserControlSoundPlayerEmergency.Location = New System.Drawing.Point(0, 74)
        Me.UserControlSoundPlayerEmergency.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlSoundPlayerEmergency.Name = "UserControlSoundPlayerEmergency"
        Me.UserControlSoundPlayerEmergency.Size = New System.Drawing.Size(362, 36)
        Me.UserControlSoundPlayerEmergency.TabIndex = 33
        '
        'UserControlSoundPlayerOffLine
        '
        Me.UserControlSoundPlayerOffLine.BackColor = System.Drawing.Color.Transparent
        Me.UserControlSoundPlayerOffLine.Location = New System.Drawing.Point(0, 38)
        Me.UserControlSoundPlayerOffLine.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlSoundPlayerOffLine.Name = "UserControlSoundPlayerOffLine"
        Me.UserControlSoundPlayerOffLine.Size = New System.Drawing.Size(362, 36)
        Me.UserControlSoundPlayerOffLine.TabIndex = 32
        '
        'UserControlSoundPlayerOnline
        '
        Me.UserControlSoundPlayerOnline.BackColor = System.Drawing.Color.Transparent
        Me.UserControlSoundPlayerOnline.Location = New System.Drawing.Point(0, 3)
        Me.UserControlSoundPlayerOnline.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlSoundPlayerOnline.Name = "UserControlSoundPlayerOnline"
        Me.UserControlSoundPlayerOnline.Size = New System.Drawing.Size(362, 36)
        Me.UserControlSoundPlayerOnline.TabIndex = 31
        '
        'GroupBoxCarConfig
        '
        Me.GroupBoxCarConfig.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxCarConfig.BackgroundImage = CType(resources.GetObject("GroupBoxCarConfig.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxCarConfig.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxCarConfig.Controls.Add(Me.CheckBoxCloseTipBaloon)
        Me.GroupBoxCarConfig.Controls.Add(Me.MaskedTextBoxTotalRefreshTime)
        Me.GroupBoxCarConfig.Controls.Add(Me.LabelTotalRefreshTime)
        Me.GroupBoxCarConfig.Controls.Add(Me.LabelSingleDisplayTime)
        Me.GroupBoxCarConfig.Controls.Add(Me.MaskedTextBoxSingleDisplayTime)
        Me.GroupBoxCarConfig.Controls.Add(Me.CheckBoxAutoSaveAlertImage)
        Me.GroupBoxCarConfig.Controls.Add(Me.LabelAutoTakeScree)
        Me.GroupBoxCarConfig.Controls.Add(Me.MaskedTextBoxAutoTakeScreen)
        Me.GroupBoxCarConfig.Controls.Add(Me.CheckBoxAutoTakeScreen)
        Me.GroupBoxCarConfig.Controls.Add(Me.CheckBoxZeroRefresh)
        Me.GroupBoxCarConfig.Controls.Add(Me.CheckBoxAlertCenter)
        Me.GroupBoxCarConfig.Controls.Add(Me.CheckBoxIsVnoAlwaysDisplayed)
        Me.GroupBoxCarConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxCarConfig.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxCarConfig.Location = New System.Drawing.Point(1, 1)
        Me.GroupBoxCarConfig.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxCarConfig.Name = "GroupBoxCarConfig"
        Me.GroupBoxCarConfig.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxCarConfig.Size = New System.Drawing.Size(361, 216)
        Me.GroupBoxCarConfig.TabIndex = 6
        Me.GroupBoxCarConfig.TabStop = False
        Me.GroupBoxCarConfig.Text = "显示方式"
        '
        'CheckBoxCloseTipBaloon
        '
        Me.CheckBoxCloseTipBaloon.AutoSize = True
        Me.CheckBoxCloseTipBaloon.Location = New System.Drawing.Point(163, 63)
        Me.CheckBoxCloseTipBaloon.Name = "CheckBoxCloseTipBaloon"
        Me.CheckBoxCloseTipBaloon.Size = New System.Drawing.Size(108, 16)
        Me.CheckBoxCloseTipBaloon.TabIndex = 33
        Me.CheckBoxCloseTipBaloon.Text = "关闭托盘提示框"
        Me.CheckBoxCloseTipBaloon.UseVisualStyleBackColor = True
        '
        'MaskedTextBoxTotalRefreshTime
        '
        Me.MaskedTextBoxTotalRefreshTime.Location = New System.Drawing.Point(126, 119)
        Me.MaskedTextBoxTotalRefreshTime.Mask = "99999"
        Me.MaskedTextBoxTotalRefreshTime.Name = "MaskedTextBoxTotalRefreshTime"
        Me.MaskedTextBoxTotalRefreshTime.Size = New System.Drawing.Size(100, 21)
        Me.MaskedTextBoxTotalRefreshTime.TabIndex = 32
        '
        'LabelTotalRefreshTime
        '
        Me.LabelTotalRefreshTime.AutoSize = True
        Me.LabelTotalRefreshTime.Location = New System.Drawing.Point(15, 119)
        Me.LabelTotalRefreshTime.Name = "LabelTotalRefreshTime"
        Me.LabelTotalRefreshTime.Size = New System.Drawing.Size(95, 12)
        Me.LabelTotalRefreshTime.TabIndex = 31
        Me.LabelTotalRefreshTime.Text = "总刷新时长(秒):"
        '
        'LabelSingleDisplayTime
        '
        Me.LabelSingleDisplayTime.AutoSize = True
        Me.LabelSingleDisplayTime.Location = New System.Drawing.Point(13, 94)
        Me.LabelSingleDisplayTime.Name = "LabelSingleDisplayTime"
        Me.LabelSingleDisplayTime.Size = New System.Drawing.Size(107, 12)
        Me.LabelSingleDisplayTime.TabIndex = 30
        Me.LabelSingleDisplayTime.Text = "单次刷新时长(秒):"
        '
        'MaskedTextBoxSingleDisplayTime
        '
        Me.MaskedTextBoxSingleDisplayTime.Location = New System.Drawing.Point(126, 91)
        Me.MaskedTextBoxSingleDisplayTime.Mask = "99999"
        Me.MaskedTextBoxSingleDisplayTime.Name = "MaskedTextBoxSingleDisplayTime"
        Me.MaskedTextBoxSingleDisplayTime.Size = New System.Drawing.Size(100, 21)
        Me.MaskedTextBoxSingleDisplayTime.TabIndex = 29
        Me.MaskedTextBoxSingleDisplayTime.ValidatingType = GetType(Integer)
        '
        'CheckBoxAutoSaveAlertImage
        '
        Me.CheckBoxAutoSaveAlertImage.AutoSize = True
        Me.CheckBoxAutoSaveAlertImage.Location = New System.Drawing.Point(6, 64)
        Me.CheckBoxAutoSaveAlertImage.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxAutoSaveAlertImage.Name = "CheckBoxAutoSaveAlertImage"
        Me.CheckBoxAutoSaveAlertImage.Size = New System.Drawing.Size(108, 16)
        Me.CheckBoxAutoSaveAlertImage.TabIndex = 28
        Me.CheckBoxAutoSaveAlertImage.Text = "报警时自动抓图"
        Me.CheckBoxAutoSaveAlertImage.UseVisualStyleBackColor = True
        '
        'LabelAutoTakeScree
        '
        Me.LabelAutoTakeScree.AutoSize = True
        Me.LabelAutoTakeScree.Location = New System.Drawing.Point(299, 46)
        Me.LabelAutoTakeScree.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelAutoTakeScree.Name = "LabelAutoTakeScree"
        Me.LabelAutoTakeScree.Size = New System.Drawing.Size(29, 12)
        Me.LabelAutoTakeScree.TabIndex = 27
        Me.LabelAutoTakeScree.Text = "分钟"
        '
        'MaskedTextBoxAutoTakeScreen
        '
        Me.MaskedTextBoxAutoTakeScreen.Location = New System.Drawing.Point(234, 38)
        Me.MaskedTextBoxAutoTakeScreen.Margin = New System.Windows.Forms.Padding(2)
        Me.MaskedTextBoxAutoTakeScreen.Name = "MaskedTextBoxAutoTakeScreen"
        Me.MaskedTextBoxAutoTakeScreen.Size = New System.Drawing.Size(61, 21)
        Me.MaskedTextBoxAutoTakeScreen.TabIndex = 26
        Me.MaskedTextBoxAutoTakeScreen.Text = "30"
        '
        'CheckBoxAutoTakeScreen
        '
        Me.CheckBoxAutoTakeScreen.AutoSize = True
        Me.CheckBoxAutoTakeScreen.Location = New System.Drawing.Point(163, 43)
        Me.CheckBoxAutoTakeScreen.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxAutoTakeScreen.Name = "CheckBoxAutoTakeScreen"
        Me.CheckBoxAutoTakeScreen.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxAutoTakeScreen.TabIndex = 25
        Me.CheckBoxAutoTakeScreen.Text = "自动截图"
        Me.CheckBoxAutoTakeScreen.UseVisualStyleBackColor = True
        '
        'CheckBoxZeroRefresh
        '
        Me.CheckBoxZeroRefresh.AutoSize = True
        Me.CheckBoxZeroRefresh.Location = New System.Drawing.Point(6, 43)
        Me.CheckBoxZeroRefresh.Name = "CheckBoxZeroRefresh"
        Me.CheckBoxZeroRefresh.Size = New System.Drawing.Size(84, 16)
        Me.CheckBoxZeroRefresh.TabIndex = 24
        Me.CheckBoxZeroRefresh.Text = "零速度刷新"
        '
        'CheckBoxAlertCenter
        '
        Me.CheckBoxAlertCenter.AutoSize = True
        Me.CheckBoxAlertCenter.Location = New System.Drawing.Point(163, 21)
        Me.CheckBoxAlertCenter.Name = "CheckBoxAlertCenter"
        Me.CheckBoxAlertCenter.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxAlertCenter.TabIndex = 15
        Me.CheckBoxAlertCenter.Text = "报警居中"
        '
        'CheckBoxIsVnoAlwaysDisplayed
        '
        Me.CheckBoxIsVnoAlwaysDisplayed.AutoSize = True
        Me.CheckBoxIsVnoAlwaysDisplayed.Location = New System.Drawing.Point(6, 21)
        Me.CheckBoxIsVnoAlwaysDisplayed.Name = "CheckBoxIsVnoAlwaysDisplayed"
        Me.CheckBoxIsVnoAlwaysDisplayed.Size = New System.Drawing.Size(108, 16)
        Me.CheckBoxIsVnoAlwaysDisplayed.TabIndex = 14
        Me.CheckBoxIsVnoAlwaysDisplayed.Text = "车牌号一直显示"
        '
        'UserControlIPAddr1
        '
        Me.UserControlIPAddr1.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.UserControlIPAddr1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UserControlIPAddr1.IP = Nothing
        Me.UserControlIPAddr1.Location = New System.Drawing.Point(80, 10)
        Me.UserControlIPAddr1.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlIPAddr1.Name = "UserControlIPAddr1"
        Me.UserControlIPAddr1.Size = New System.Drawing.Size(136, 22)
        Me.UserControlIPAddr1.TabIndex = 7
        '
        'txtServerConfigPort
        '
        Me.txtServerConfigPort.Location = New System.Drawing.Point(306, 10)
        Me.txtServerConfigPort.Mask = "00000"
        Me.txtServerConfigPort.Name = "txtServerConfigPort"
        Me.txtServerConfigPort.Size = New System.Drawing.Size(53, 21)
        Me.txtServerConfigPort.TabIndex = 6
        '
        'lblServerConfigPort
        '
        Me.lblServerConfigPort.AutoSize = True
        Me.lblServerConfigPort.BackColor = System.Drawing.Color.Transparent
        Me.lblServerConfigPort.Location = New System.Drawing.Point(220, 10)
        Me.lblServerConfigPort.Name = "lblServerConfigPort"
        Me.lblServerConfigPort.Size = New System.Drawing.Size(89, 12)
        Me.lblServerConfigPort.TabIndex = 2
        Me.lblServerConfigPort.Text = "服务中心Port："
        '
        'lblServerConfigIp
        '
        Me.lblServerConfigIp.AutoSize = True
        Me.lblServerConfigIp.BackColor = System.Drawing.Color.Transparent
        Me.lblServerConfigIp.Location = New System.Drawing.Point(1, 10)
        Me.lblServerConfigIp.Name = "lblServerConfigIp"
        Me.lblServerConfigIp.Size = New System.Drawing.Size(77, 12)
        Me.lblServerConfigIp.TabIndex = 0
        Me.lblServerConfigIp.Text = "服务中心IP："
        '
        'CheckBoxIsCheckLoadon
        '
        Me.CheckBoxIsCheckLoadon.AutoSize = True
        Me.CheckBoxIsCheckLoadon.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxIsCheckLoadon.Location = New System.Drawing.Point(196, 163)
        Me.CheckBoxIsCheckLoadon.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxIsCheckLoadon.Name = "CheckBoxIsCheckLoadon"
        Me.CheckBoxIsCheckLoadon.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxIsCheckLoadon.TabIndex = 15
        Me.CheckBoxIsCheckLoadon.Text = "判断装载状态"
        Me.CheckBoxIsCheckLoadon.UseVisualStyleBackColor = False
        '
        'CheckBoxExtendReportTemp
        '
        Me.CheckBoxExtendReportTemp.AutoSize = True
        Me.CheckBoxExtendReportTemp.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxExtendReportTemp.Location = New System.Drawing.Point(56, 163)
        Me.CheckBoxExtendReportTemp.Name = "CheckBoxExtendReportTemp"
        Me.CheckBoxExtendReportTemp.Size = New System.Drawing.Size(120, 16)
        Me.CheckBoxExtendReportTemp.TabIndex = 14
        Me.CheckBoxExtendReportTemp.Text = "精确统计包含温度"
        Me.CheckBoxExtendReportTemp.UseVisualStyleBackColor = False
        '
        'CheckBoxNormalOilReportByTime
        '
        Me.CheckBoxNormalOilReportByTime.AutoSize = True
        Me.CheckBoxNormalOilReportByTime.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxNormalOilReportByTime.Location = New System.Drawing.Point(196, 143)
        Me.CheckBoxNormalOilReportByTime.Name = "CheckBoxNormalOilReportByTime"
        Me.CheckBoxNormalOilReportByTime.Size = New System.Drawing.Size(132, 16)
        Me.CheckBoxNormalOilReportByTime.TabIndex = 13
        Me.CheckBoxNormalOilReportByTime.Text = "按时间统计理论耗油"
        Me.CheckBoxNormalOilReportByTime.UseVisualStyleBackColor = False
        '
        'CheckBoxOilCorrect
        '
        Me.CheckBoxOilCorrect.AutoSize = True
        Me.CheckBoxOilCorrect.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxOilCorrect.Location = New System.Drawing.Point(196, 123)
        Me.CheckBoxOilCorrect.Name = "CheckBoxOilCorrect"
        Me.CheckBoxOilCorrect.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxOilCorrect.TabIndex = 12
        Me.CheckBoxOilCorrect.Text = "油耗校正"
        Me.CheckBoxOilCorrect.UseVisualStyleBackColor = False
        '
        'CheckBoxExitClr
        '
        Me.CheckBoxExitClr.AutoSize = True
        Me.CheckBoxExitClr.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxExitClr.Location = New System.Drawing.Point(196, 103)
        Me.CheckBoxExitClr.Name = "CheckBoxExitClr"
        Me.CheckBoxExitClr.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxExitClr.TabIndex = 11
        Me.CheckBoxExitClr.Text = "退出清空附加"
        Me.CheckBoxExitClr.UseVisualStyleBackColor = False
        '
        'CheckBoxOilPercent
        '
        Me.CheckBoxOilPercent.AutoSize = True
        Me.CheckBoxOilPercent.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxOilPercent.Location = New System.Drawing.Point(196, 83)
        Me.CheckBoxOilPercent.Name = "CheckBoxOilPercent"
        Me.CheckBoxOilPercent.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxOilPercent.TabIndex = 10
        Me.CheckBoxOilPercent.Text = "显示成百分比"
        Me.CheckBoxOilPercent.UseVisualStyleBackColor = False
        '
        'CheckBoxShowCheckAll
        '
        Me.CheckBoxShowCheckAll.AutoSize = True
        Me.CheckBoxShowCheckAll.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxShowCheckAll.Location = New System.Drawing.Point(56, 143)
        Me.CheckBoxShowCheckAll.Name = "CheckBoxShowCheckAll"
        Me.CheckBoxShowCheckAll.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxShowCheckAll.TabIndex = 9
        Me.CheckBoxShowCheckAll.Text = "显示实时选项"
        Me.CheckBoxShowCheckAll.UseVisualStyleBackColor = False
        '
        'CheckBoxShowDailyReport
        '
        Me.CheckBoxShowDailyReport.AutoSize = True
        Me.CheckBoxShowDailyReport.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxShowDailyReport.Location = New System.Drawing.Point(56, 123)
        Me.CheckBoxShowDailyReport.Name = "CheckBoxShowDailyReport"
        Me.CheckBoxShowDailyReport.Size = New System.Drawing.Size(144, 16)
        Me.CheckBoxShowDailyReport.TabIndex = 8
        Me.CheckBoxShowDailyReport.Text = "扩展信息显示当日信息"
        Me.CheckBoxShowDailyReport.UseVisualStyleBackColor = False
        '
        'CheckBoxVehicleTree
        '
        Me.CheckBoxVehicleTree.AutoSize = True
        Me.CheckBoxVehicleTree.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxVehicleTree.Location = New System.Drawing.Point(56, 103)
        Me.CheckBoxVehicleTree.Name = "CheckBoxVehicleTree"
        Me.CheckBoxVehicleTree.Size = New System.Drawing.Size(84, 16)
        Me.CheckBoxVehicleTree.TabIndex = 6
        Me.CheckBoxVehicleTree.Text = "显示车辆树"
        Me.CheckBoxVehicleTree.UseVisualStyleBackColor = False
        '
        'CheckBoxMonitorTool
        '
        Me.CheckBoxMonitorTool.AutoSize = True
        Me.CheckBoxMonitorTool.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxMonitorTool.Location = New System.Drawing.Point(56, 83)
        Me.CheckBoxMonitorTool.Name = "CheckBoxMonitorTool"
        Me.CheckBoxMonitorTool.Size = New System.Drawing.Size(132, 16)
        Me.CheckBoxMonitorTool.TabIndex = 5
        Me.CheckBoxMonitorTool.Text = "显示实时监控工具条"
        Me.CheckBoxMonitorTool.UseVisualStyleBackColor = False
        '
        'TextBoxUserName
        '
        Me.TextBoxUserName.Location = New System.Drawing.Point(124, 56)
        Me.TextBoxUserName.Name = "TextBoxUserName"
        Me.TextBoxUserName.Size = New System.Drawing.Size(140, 21)
        Me.TextBoxUserName.TabIndex = 4
        '
        'LabelUserName
        '
        Me.LabelUserName.AutoSize = True
        Me.LabelUserName.BackColor = System.Drawing.Color.Transparent
        Me.LabelUserName.Location = New System.Drawing.Point(56, 59)
        Me.LabelUserName.Name = "LabelUserName"
        Me.LabelUserName.Size = New System.Drawing.Size(65, 12)
        Me.LabelUserName.TabIndex = 3
        Me.LabelUserName.Text = "用户名称："
        '
        'TextBoxAppTitle
        '
        Me.TextBoxAppTitle.Location = New System.Drawing.Point(124, 20)
        Me.TextBoxAppTitle.Name = "TextBoxAppTitle"
        Me.TextBoxAppTitle.Size = New System.Drawing.Size(140, 21)
        Me.TextBoxAppTitle.TabIndex = 1
        '
        'LabelAppTitle
        '
        Me.LabelAppTitle.AutoSize = True
        Me.LabelAppTitle.BackColor = System.Drawing.Color.Transparent
        Me.LabelAppTitle.Location = New System.Drawing.Point(53, 23)
        Me.LabelAppTitle.Name = "LabelAppTitle"
        Me.LabelAppTitle.Size = New System.Drawing.Size(65, 12)
        Me.LabelAppTitle.TabIndex = 0
        Me.LabelAppTitle.Text = "系统名称："
        '
        'CheckBoxMsgPop
        '
        Me.CheckBoxMsgPop.AutoSize = True
        Me.CheckBoxMsgPop.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxMsgPop.Location = New System.Drawing.Point(204, 22)
        Me.CheckBoxMsgPop.Name = "CheckBoxMsgPop"
        Me.CheckBoxMsgPop.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxMsgPop.TabIndex = 3
        Me.CheckBoxMsgPop.Text = "消息提示"
        Me.CheckBoxMsgPop.UseVisualStyleBackColor = False
        '
        'CheckBoxAlertPop
        '
        Me.CheckBoxAlertPop.AutoSize = True
        Me.CheckBoxAlertPop.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxAlertPop.Location = New System.Drawing.Point(126, 22)
        Me.CheckBoxAlertPop.Name = "CheckBoxAlertPop"
        Me.CheckBoxAlertPop.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxAlertPop.TabIndex = 2
        Me.CheckBoxAlertPop.Text = "报警提示"
        Me.CheckBoxAlertPop.UseVisualStyleBackColor = False
        '
        'CheckBoxOfflinePop
        '
        Me.CheckBoxOfflinePop.AutoSize = True
        Me.CheckBoxOfflinePop.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxOfflinePop.Location = New System.Drawing.Point(39, 22)
        Me.CheckBoxOfflinePop.Name = "CheckBoxOfflinePop"
        Me.CheckBoxOfflinePop.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxOfflinePop.TabIndex = 1
        Me.CheckBoxOfflinePop.Text = "离线提示"
        Me.CheckBoxOfflinePop.UseVisualStyleBackColor = False
        '
        'GroupBoxAlertDisplay
        '
        Me.GroupBoxAlertDisplay.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxAlertDisplay.BackgroundImage = CType(resources.GetObject("GroupBoxAlertDisplay.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxAlertDisplay.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxAlertDisplay.Controls.Add(Me.CheckBoxGateWayAlert)
        Me.GroupBoxAlertDisplay.Controls.Add(Me.CheckBoxPowerCutAlert)
        Me.GroupBoxAlertDisplay.Controls.Add(Me.CheckBoxOverSpeedAlert)
        Me.GroupBoxAlertDisplay.Controls.Add(Me.CheckBoxEmergentAlert)
        Me.GroupBoxAlertDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxAlertDisplay.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxAlertDisplay.Location = New System.Drawing.Point(1, 1)
        Me.GroupBoxAlertDisplay.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxAlertDisplay.Name = "GroupBoxAlertDisplay"
        Me.GroupBoxAlertDisplay.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxAlertDisplay.Size = New System.Drawing.Size(361, 216)
        Me.GroupBoxAlertDisplay.TabIndex = 0
        Me.GroupBoxAlertDisplay.TabStop = False
        Me.GroupBoxAlertDisplay.Text = "可以打开或关闭报警提示"
        '
        'CheckBoxGateWayAlert
        '
        Me.CheckBoxGateWayAlert.AutoSize = True
        Me.CheckBoxGateWayAlert.Location = New System.Drawing.Point(176, 75)
        Me.CheckBoxGateWayAlert.Name = "CheckBoxGateWayAlert"
        Me.CheckBoxGateWayAlert.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxGateWayAlert.TabIndex = 3
        Me.CheckBoxGateWayAlert.Text = "网关报警"
        '
        'CheckBoxPowerCutAlert
        '
        Me.CheckBoxPowerCutAlert.AutoSize = True
        Me.CheckBoxPowerCutAlert.Location = New System.Drawing.Point(40, 75)
        Me.CheckBoxPowerCutAlert.Name = "CheckBoxPowerCutAlert"
        Me.CheckBoxPowerCutAlert.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxPowerCutAlert.TabIndex = 2
        Me.CheckBoxPowerCutAlert.Text = "断电报警"
        '
        'CheckBoxOverSpeedAlert
        '
        Me.CheckBoxOverSpeedAlert.AutoSize = True
        Me.CheckBoxOverSpeedAlert.Location = New System.Drawing.Point(176, 22)
        Me.CheckBoxOverSpeedAlert.Name = "CheckBoxOverSpeedAlert"
        Me.CheckBoxOverSpeedAlert.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxOverSpeedAlert.TabIndex = 1
        Me.CheckBoxOverSpeedAlert.Text = "超速报警"
        '
        'CheckBoxEmergentAlert
        '
        Me.CheckBoxEmergentAlert.AutoSize = True
        Me.CheckBoxEmergentAlert.Location = New System.Drawing.Point(40, 22)
        Me.CheckBoxEmergentAlert.Name = "CheckBoxEmergentAlert"
        Me.CheckBoxEmergentAlert.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxEmergentAlert.TabIndex = 0
        Me.CheckBoxEmergentAlert.Text = "紧急报警"
        '
        'GroupBoxLoadOn
        '
        Me.GroupBoxLoadOn.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxLoadOn.BackgroundImage = CType(resources.GetObject("GroupBoxLoadOn.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxLoadOn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxLoadOn.Controls.Add(Me.LabelLoadOnHeader)
        Me.GroupBoxLoadOn.Controls.Add(Me.LabelLoadOnTrue)
        Me.GroupBoxLoadOn.Controls.Add(Me.TextBoxLoadOnStOP)
        Me.GroupBoxLoadOn.Controls.Add(Me.LabelLoadOnFalse)
        Me.GroupBoxLoadOn.Controls.Add(Me.LabelLoadOnStop)
        Me.GroupBoxLoadOn.Controls.Add(Me.TextBoxLoadOnHeader)
        Me.GroupBoxLoadOn.Controls.Add(Me.TextBoxLoadOnFalse)
        Me.GroupBoxLoadOn.Controls.Add(Me.TextBoxLoadOnTrue)
        Me.GroupBoxLoadOn.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxLoadOn.Location = New System.Drawing.Point(4, 4)
        Me.GroupBoxLoadOn.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxLoadOn.Name = "GroupBoxLoadOn"
        Me.GroupBoxLoadOn.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxLoadOn.Size = New System.Drawing.Size(357, 79)
        Me.GroupBoxLoadOn.TabIndex = 12
        Me.GroupBoxLoadOn.TabStop = False
        Me.GroupBoxLoadOn.Text = "加载自定义"
        '
        'LabelLoadOnHeader
        '
        Me.LabelLoadOnHeader.AutoSize = True
        Me.LabelLoadOnHeader.BackColor = System.Drawing.Color.Transparent
        Me.LabelLoadOnHeader.Location = New System.Drawing.Point(3, 17)
        Me.LabelLoadOnHeader.Name = "LabelLoadOnHeader"
        Me.LabelLoadOnHeader.Size = New System.Drawing.Size(65, 12)
        Me.LabelLoadOnHeader.TabIndex = 0
        Me.LabelLoadOnHeader.Text = "自定义头："
        '
        'LabelLoadOnTrue
        '
        Me.LabelLoadOnTrue.AutoSize = True
        Me.LabelLoadOnTrue.BackColor = System.Drawing.Color.Transparent
        Me.LabelLoadOnTrue.Location = New System.Drawing.Point(150, 17)
        Me.LabelLoadOnTrue.Name = "LabelLoadOnTrue"
        Me.LabelLoadOnTrue.Size = New System.Drawing.Size(65, 12)
        Me.LabelLoadOnTrue.TabIndex = 1
        Me.LabelLoadOnTrue.Text = "正值显示："
        '
        'TextBoxLoadOnStOP
        '
        Me.TextBoxLoadOnStOP.Location = New System.Drawing.Point(220, 40)
        Me.TextBoxLoadOnStOP.Name = "TextBoxLoadOnStOP"
        Me.TextBoxLoadOnStOP.Size = New System.Drawing.Size(80, 21)
        Me.TextBoxLoadOnStOP.TabIndex = 8
        '
        'LabelLoadOnFalse
        '
        Me.LabelLoadOnFalse.AutoSize = True
        Me.LabelLoadOnFalse.BackColor = System.Drawing.Color.Transparent
        Me.LabelLoadOnFalse.Location = New System.Drawing.Point(3, 40)
        Me.LabelLoadOnFalse.Name = "LabelLoadOnFalse"
        Me.LabelLoadOnFalse.Size = New System.Drawing.Size(65, 12)
        Me.LabelLoadOnFalse.TabIndex = 2
        Me.LabelLoadOnFalse.Text = "负值显示："
        '
        'LabelLoadOnStop
        '
        Me.LabelLoadOnStop.AutoSize = True
        Me.LabelLoadOnStop.BackColor = System.Drawing.Color.Transparent
        Me.LabelLoadOnStop.Location = New System.Drawing.Point(150, 40)
        Me.LabelLoadOnStop.Name = "LabelLoadOnStop"
        Me.LabelLoadOnStop.Size = New System.Drawing.Size(65, 12)
        Me.LabelLoadOnStop.TabIndex = 7
        Me.LabelLoadOnStop.Text = "中值显示："
        '
        'TextBoxLoadOnHeader
        '
        Me.TextBoxLoadOnHeader.Location = New System.Drawing.Point(70, 14)
        Me.TextBoxLoadOnHeader.Name = "TextBoxLoadOnHeader"
        Me.TextBoxLoadOnHeader.Size = New System.Drawing.Size(70, 21)
        Me.TextBoxLoadOnHeader.TabIndex = 4
        '
        'TextBoxLoadOnFalse
        '
        Me.TextBoxLoadOnFalse.Location = New System.Drawing.Point(70, 40)
        Me.TextBoxLoadOnFalse.Name = "TextBoxLoadOnFalse"
        Me.TextBoxLoadOnFalse.Size = New System.Drawing.Size(70, 21)
        Me.TextBoxLoadOnFalse.TabIndex = 6
        '
        'TextBoxLoadOnTrue
        '
        Me.TextBoxLoadOnTrue.Location = New System.Drawing.Point(220, 14)
        Me.TextBoxLoadOnTrue.Name = "TextBoxLoadOnTrue"
        Me.TextBoxLoadOnTrue.Size = New System.Drawing.Size(80, 21)
        Me.TextBoxLoadOnTrue.TabIndex = 5
        '
        'GroupBoxInterval
        '
        Me.GroupBoxInterval.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxInterval.BackgroundImage = CType(resources.GetObject("GroupBoxInterval.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxInterval.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxInterval.Controls.Add(Me.RadioButtonIntervalDisplayBoolean)
        Me.GroupBoxInterval.Controls.Add(Me.RadioButtonIntervalDisplayOri)
        Me.GroupBoxInterval.Controls.Add(Me.RadioButtonIntervalDisable)
        Me.GroupBoxInterval.Controls.Add(Me.TextBoxInterval)
        Me.GroupBoxInterval.Controls.Add(Me.LabelInterval)
        Me.GroupBoxInterval.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxInterval.Location = New System.Drawing.Point(4, 90)
        Me.GroupBoxInterval.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxInterval.Name = "GroupBoxInterval"
        Me.GroupBoxInterval.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxInterval.Size = New System.Drawing.Size(360, 96)
        Me.GroupBoxInterval.TabIndex = 11
        Me.GroupBoxInterval.TabStop = False
        Me.GroupBoxInterval.Text = "间隔自定义"
        '
        'RadioButtonIntervalDisplayBoolean
        '
        Me.RadioButtonIntervalDisplayBoolean.AutoSize = True
        Me.RadioButtonIntervalDisplayBoolean.Location = New System.Drawing.Point(147, 43)
        Me.RadioButtonIntervalDisplayBoolean.Name = "RadioButtonIntervalDisplayBoolean"
        Me.RadioButtonIntervalDisplayBoolean.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonIntervalDisplayBoolean.TabIndex = 13
        Me.RadioButtonIntervalDisplayBoolean.Text = "显示是否"
        Me.RadioButtonIntervalDisplayBoolean.UseVisualStyleBackColor = True
        '
        'RadioButtonIntervalDisplayOri
        '
        Me.RadioButtonIntervalDisplayOri.AutoSize = True
        Me.RadioButtonIntervalDisplayOri.Location = New System.Drawing.Point(220, 21)
        Me.RadioButtonIntervalDisplayOri.Name = "RadioButtonIntervalDisplayOri"
        Me.RadioButtonIntervalDisplayOri.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonIntervalDisplayOri.TabIndex = 12
        Me.RadioButtonIntervalDisplayOri.Text = "显示原始"
        Me.RadioButtonIntervalDisplayOri.UseVisualStyleBackColor = True
        '
        'RadioButtonIntervalDisable
        '
        Me.RadioButtonIntervalDisable.AutoSize = True
        Me.RadioButtonIntervalDisable.Checked = True
        Me.RadioButtonIntervalDisable.Location = New System.Drawing.Point(147, 19)
        Me.RadioButtonIntervalDisable.Name = "RadioButtonIntervalDisable"
        Me.RadioButtonIntervalDisable.Size = New System.Drawing.Size(59, 16)
        Me.RadioButtonIntervalDisable.TabIndex = 11
        Me.RadioButtonIntervalDisable.TabStop = True
        Me.RadioButtonIntervalDisable.Text = "不启用"
        Me.RadioButtonIntervalDisable.UseVisualStyleBackColor = True
        '
        'TextBoxInterval
        '
        Me.TextBoxInterval.Location = New System.Drawing.Point(41, 14)
        Me.TextBoxInterval.Name = "TextBoxInterval"
        Me.TextBoxInterval.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxInterval.TabIndex = 10
        Me.TextBoxInterval.Text = "间隔"
        '
        'LabelInterval
        '
        Me.LabelInterval.AutoSize = True
        Me.LabelInterval.BackColor = System.Drawing.Color.Transparent
        Me.LabelInterval.Location = New System.Drawing.Point(6, 16)
        Me.LabelInterval.Name = "LabelInterval"
        Me.LabelInterval.Size = New System.Drawing.Size(29, 12)
        Me.LabelInterval.TabIndex = 9
        Me.LabelInterval.Text = "间隔"
        '
        'UserControlDisplayMonitor1
        '
        Me.UserControlDisplayMonitor1.appcolAngleShow = True
        Me.UserControlDisplayMonitor1.appColAreaNameShow = True
        Me.UserControlDisplayMonitor1.appcolIntervalShow = True
        Me.UserControlDisplayMonitor1.appcolIsOnlineShow = True
        Me.UserControlDisplayMonitor1.appcolIsValideShow = True
        Me.UserControlDisplayMonitor1.appcolLatitudeShow = True
        Me.UserControlDisplayMonitor1.appcolLongtitudeShow = True
        Me.UserControlDisplayMonitor1.appColumnAltitudeShow = True
        Me.UserControlDisplayMonitor1.appColumnDistanceShow = True
        Me.UserControlDisplayMonitor1.appColumnIsLoadOnShow = True
        Me.UserControlDisplayMonitor1.appColumnMemoShow = True
        Me.UserControlDisplayMonitor1.appColumnOilShow = True
        Me.UserControlDisplayMonitor1.appColumnPresureShow = False
        Me.UserControlDisplayMonitor1.appColumnTempShow = True
        Me.UserControlDisplayMonitor1.appColumnTerminalIDShow = True
        Me.UserControlDisplayMonitor1.appColumnVolShow = True
        Me.UserControlDisplayMonitor1.appColumnWeightShow = False
        Me.UserControlDisplayMonitor1.BackColor = System.Drawing.Color.Transparent
        Me.UserControlDisplayMonitor1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlDisplayMonitor1.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDisplayMonitor1.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlDisplayMonitor1.Name = "UserControlDisplayMonitor1"
        Me.UserControlDisplayMonitor1.Size = New System.Drawing.Size(361, 216)
        Me.UserControlDisplayMonitor1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBox1.Controls.Add(Me.MaskedTextBoxFilterCount)
        Me.GroupBox1.Controls.Add(Me.LabelFilterCount)
        Me.GroupBox1.Controls.Add(Me.UserControlOilSpeedGateMain)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(1, 1)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(361, 216)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'MaskedTextBoxFilterCount
        '
        Me.MaskedTextBoxFilterCount.Location = New System.Drawing.Point(168, 150)
        Me.MaskedTextBoxFilterCount.Margin = New System.Windows.Forms.Padding(2)
        Me.MaskedTextBoxFilterCount.Name = "MaskedTextBoxFilterCount"
        Me.MaskedTextBoxFilterCount.Size = New System.Drawing.Size(50, 21)
        Me.MaskedTextBoxFilterCount.TabIndex = 2
        '
        'LabelFilterCount
        '
        Me.LabelFilterCount.AutoSize = True
        Me.LabelFilterCount.Location = New System.Drawing.Point(71, 158)
        Me.LabelFilterCount.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelFilterCount.Name = "LabelFilterCount"
        Me.LabelFilterCount.Size = New System.Drawing.Size(65, 12)
        Me.LabelFilterCount.TabIndex = 1
        Me.LabelFilterCount.Text = "过滤数量："
        '
        'UserControlOilSpeedGateMain
        '
        Me.UserControlOilSpeedGateMain.Location = New System.Drawing.Point(57, 20)
        Me.UserControlOilSpeedGateMain.LowSpeedGate = CType(10, UShort)
        Me.UserControlOilSpeedGateMain.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlOilSpeedGateMain.Name = "UserControlOilSpeedGateMain"
        Me.UserControlOilSpeedGateMain.OilAddGate = CType(10, UShort)
        Me.UserControlOilSpeedGateMain.OilSubGate = CType(10, UShort)
        Me.UserControlOilSpeedGateMain.OverSpeedGate = CType(80, UShort)
        Me.UserControlOilSpeedGateMain.Size = New System.Drawing.Size(173, 123)
        Me.UserControlOilSpeedGateMain.TabIndex = 0
        '
        'UserControlUserConfigAltitude
        '
        Me.UserControlUserConfigAltitude.BackColor = System.Drawing.Color.Transparent
        Me.UserControlUserConfigAltitude.DisplayHeader = "海拔自定义"
        Me.UserControlUserConfigAltitude.Location = New System.Drawing.Point(1, 101)
        Me.UserControlUserConfigAltitude.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlUserConfigAltitude.Name = "UserControlUserConfigAltitude"
        Me.UserControlUserConfigAltitude.Size = New System.Drawing.Size(358, 65)
        Me.UserControlUserConfigAltitude.TabIndex = 14
        Me.UserControlUserConfigAltitude.userConfigFalse = ""
        Me.UserControlUserConfigAltitude.UserConfigHeader = ""
        Me.UserControlUserConfigAltitude.UserConfigIsEnable = False
        Me.UserControlUserConfigAltitude.userConfigTrue = ""
        Me.UserControlUserConfigAltitude.userConfigZero = ""
        '
        'UserControlUserConfigVoltage
        '
        Me.UserControlUserConfigVoltage.BackColor = System.Drawing.Color.Transparent
        Me.UserControlUserConfigVoltage.DisplayHeader = "电压自定义"
        Me.UserControlUserConfigVoltage.Location = New System.Drawing.Point(0, 28)
        Me.UserControlUserConfigVoltage.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlUserConfigVoltage.Name = "UserControlUserConfigVoltage"
        Me.UserControlUserConfigVoltage.Size = New System.Drawing.Size(357, 65)
        Me.UserControlUserConfigVoltage.TabIndex = 0
        Me.UserControlUserConfigVoltage.userConfigFalse = "无"
        Me.UserControlUserConfigVoltage.UserConfigHeader = "电压"
        Me.UserControlUserConfigVoltage.UserConfigIsEnable = False
        Me.UserControlUserConfigVoltage.userConfigTrue = "有"
        Me.UserControlUserConfigVoltage.userConfigZero = "零"
        '
        'ButtonSaveConfig
        '
        Me.ButtonSaveConfig.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonSaveConfig.BackColor = System.Drawing.Color.Transparent
        Me.ButtonSaveConfig.BackgroundImage = CType(resources.GetObject("ButtonSaveConfig.BackgroundImage"), System.Drawing.Image)
        Me.ButtonSaveConfig.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonSaveConfig.FlatAppearance.BorderSize = 0
        Me.ButtonSaveConfig.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonSaveConfig.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonSaveConfig.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSaveConfig.ForeColor = System.Drawing.Color.Black
        Me.ButtonSaveConfig.Location = New System.Drawing.Point(142, 2)
        Me.ButtonSaveConfig.Name = "ButtonSaveConfig"
        Me.ButtonSaveConfig.Size = New System.Drawing.Size(68, 24)
        Me.ButtonSaveConfig.TabIndex = 1
        Me.ButtonSaveConfig.Text = "确定"
        Me.ButtonSaveConfig.UseVisualStyleBackColor = False
        '
        'ToolTipSystemConfig
        '
        Me.ToolTipSystemConfig.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TabControlSystemConfig, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelEx2, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(369, 274)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'TabControlSystemConfig
        '
        Me.TabControlSystemConfig.Controls.Add(Me.ClassMyTabPageSoundConfig)
        Me.TabControlSystemConfig.Controls.Add(Me.ClassMyTabPageCarConfig)
        Me.TabControlSystemConfig.Controls.Add(Me.ClassMyTabPageServerConfig)
        Me.TabControlSystemConfig.Controls.Add(Me.ClassMyTabPageAppTitle)
        Me.TabControlSystemConfig.Controls.Add(Me.ClassMyTabPagePopup)
        Me.TabControlSystemConfig.Controls.Add(Me.TabPageAlertDisplay)
        Me.TabControlSystemConfig.Controls.Add(Me.TabItem2)
        Me.TabControlSystemConfig.Controls.Add(Me.ClassMyTabPageMonitorCfg)
        Me.TabControlSystemConfig.Controls.Add(Me.ClassMyTabPageReportSet)
        Me.TabControlSystemConfig.Controls.Add(Me.ClassMyTabPageUserConfig2)
        Me.TabControlSystemConfig.Controls.Add(Me.TabPageVoiceBox)
        Me.TabControlSystemConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlSystemConfig.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControlSystemConfig.ForeColor = System.Drawing.Color.Black
        Me.TabControlSystemConfig.Location = New System.Drawing.Point(2, 2)
        Me.TabControlSystemConfig.Margin = New System.Windows.Forms.Padding(2)
        Me.TabControlSystemConfig.Name = "TabControlSystemConfig"
        Me.TabControlSystemConfig.SelectedIndex = 0
        Me.TabControlSystemConfig.Size = New System.Drawing.Size(365, 238)
        Me.TabControlSystemConfig.TabIndex = 4
        Me.TabControlSystemConfig.Text = "TabControl1"
        '
        'ClassMyTabPageSoundConfig
        '
        Me.ClassMyTabPageSoundConfig.Controls.Add(Me.Panel1)
        Me.ClassMyTabPageSoundConfig.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageSoundConfig.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageSoundConfig.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageSoundConfig.Name = "ClassMyTabPageSoundConfig"
        Me.ClassMyTabPageSoundConfig.Size = New System.Drawing.Size(363, 218)
        Me.ClassMyTabPageSoundConfig.TabIndex = 4
        Me.ClassMyTabPageSoundConfig.Text = "声音"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.UserControlSoundPlayerMoving)
        Me.Panel1.Controls.Add(Me.UserControlSoundPlayerOnline)
        Me.Panel1.Controls.Add(Me.UserControlSoundPlayerOverSpeed)
        Me.Panel1.Controls.Add(Me.UserControlSoundPlayerEmergency)
        Me.Panel1.Controls.Add(Me.UserControlSoundPlayerOffLine)
        Me.Panel1.Controls.Add(Me.UserControlSoundPlayerPowerCut)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel1.Size = New System.Drawing.Size(363, 218)
        Me.Panel1.TabIndex = 1
        '
        'ClassMyTabPageCarConfig
        '
        Me.ClassMyTabPageCarConfig.Controls.Add(Me.Panel2)
        Me.ClassMyTabPageCarConfig.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageCarConfig.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageCarConfig.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageCarConfig.Name = "ClassMyTabPageCarConfig"
        Me.ClassMyTabPageCarConfig.Size = New System.Drawing.Size(363, 218)
        Me.ClassMyTabPageCarConfig.TabIndex = 3
        Me.ClassMyTabPageCarConfig.Text = "车辆配置"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.GroupBoxCarConfig)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel2.Size = New System.Drawing.Size(363, 218)
        Me.Panel2.TabIndex = 2
        '
        'ClassMyTabPageServerConfig
        '
        Me.ClassMyTabPageServerConfig.Controls.Add(Me.Panel3)
        Me.ClassMyTabPageServerConfig.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageServerConfig.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageServerConfig.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageServerConfig.Name = "ClassMyTabPageServerConfig"
        Me.ClassMyTabPageServerConfig.Size = New System.Drawing.Size(363, 218)
        Me.ClassMyTabPageServerConfig.TabIndex = 2
        Me.ClassMyTabPageServerConfig.Text = "服务中心配置"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Controls.Add(Me.YGroupBox1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel3.Size = New System.Drawing.Size(363, 218)
        Me.Panel3.TabIndex = 3
        '
        'YGroupBox1
        '
        Me.YGroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox1.BackgroundImage = CType(resources.GetObject("YGroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.YGroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YGroupBox1.Controls.Add(Me.MaskedTextBoxSearchMinVehicleCount)
        Me.YGroupBox1.Controls.Add(Me.LabelSearchMinVehicleCount)
        Me.YGroupBox1.Controls.Add(Me.LabelSplitter)
        Me.YGroupBox1.Controls.Add(Me.MaskedTextBoxSearchMaxRadius)
        Me.YGroupBox1.Controls.Add(Me.MaskedTextBoxSearchMinRadius)
        Me.YGroupBox1.Controls.Add(Me.LabelSearchRadius)
        Me.YGroupBox1.Controls.Add(Me.TextBoxDomain)
        Me.YGroupBox1.Controls.Add(Me.YLabelDomain)
        Me.YGroupBox1.Controls.Add(Me.YLabel1)
        Me.YGroupBox1.Controls.Add(Me.TextBoxServiceAddr)
        Me.YGroupBox1.Controls.Add(Me.YLabelServiceAddr)
        Me.YGroupBox1.Controls.Add(Me.Label3GMemo)
        Me.YGroupBox1.Controls.Add(Me.TextBox3GCall)
        Me.YGroupBox1.Controls.Add(Me.Label3GCall)
        Me.YGroupBox1.Controls.Add(Me.lblServerConfigIp)
        Me.YGroupBox1.Controls.Add(Me.UserControlIPAddr1)
        Me.YGroupBox1.Controls.Add(Me.lblServerConfigPort)
        Me.YGroupBox1.Controls.Add(Me.txtServerConfigPort)
        Me.YGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox1.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox1.Location = New System.Drawing.Point(1, 1)
        Me.YGroupBox1.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.YGroupBox1.Name = "YGroupBox1"
        Me.YGroupBox1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.YGroupBox1.Size = New System.Drawing.Size(361, 216)
        Me.YGroupBox1.TabIndex = 8
        Me.YGroupBox1.TabStop = False
        '
        'MaskedTextBoxSearchMinRadius
        '
        Me.MaskedTextBoxSearchMinRadius.Location = New System.Drawing.Point(92, 122)
        Me.MaskedTextBoxSearchMinRadius.Mask = "999"
        Me.MaskedTextBoxSearchMinRadius.Name = "MaskedTextBoxSearchMinRadius"
        Me.MaskedTextBoxSearchMinRadius.Size = New System.Drawing.Size(53, 21)
        Me.MaskedTextBoxSearchMinRadius.TabIndex = 18
        Me.MaskedTextBoxSearchMinRadius.Text = "100"
        '
        'LabelSearchRadius
        '
        Me.LabelSearchRadius.AutoSize = True
        Me.LabelSearchRadius.Location = New System.Drawing.Point(3, 125)
        Me.LabelSearchRadius.Name = "LabelSearchRadius"
        Me.LabelSearchRadius.Size = New System.Drawing.Size(83, 12)
        Me.LabelSearchRadius.TabIndex = 17
        Me.LabelSearchRadius.Text = "查询半径(米):"
        '
        'TextBoxDomain
        '
        Me.TextBoxDomain.Location = New System.Drawing.Point(80, 189)
        Me.TextBoxDomain.Name = "TextBoxDomain"
        Me.TextBoxDomain.Size = New System.Drawing.Size(136, 21)
        Me.TextBoxDomain.TabIndex = 16
        '
        'YLabelDomain
        '
        Me.YLabelDomain.AutoSize = True
        Me.YLabelDomain.BackColor = System.Drawing.Color.Transparent
        Me.YLabelDomain.Location = New System.Drawing.Point(1, 189)
        Me.YLabelDomain.Name = "YLabelDomain"
        Me.YLabelDomain.Size = New System.Drawing.Size(71, 12)
        Me.YLabelDomain.TabIndex = 15
        Me.YLabelDomain.Text = "服务器域名:"
        '
        'YLabel1
        '
        Me.YLabel1.BackColor = System.Drawing.Color.Transparent
        Me.YLabel1.Location = New System.Drawing.Point(1, 152)
        Me.YLabel1.Name = "YLabel1"
        Me.YLabel1.Size = New System.Drawing.Size(357, 27)
        Me.YLabel1.TabIndex = 14
        Me.YLabel1.Text = "在查询地址时使用此字段，只查询服务地的相关内容,为空时查询全国范围"
        '
        'TextBoxServiceAddr
        '
        Me.TextBoxServiceAddr.Location = New System.Drawing.Point(80, 95)
        Me.TextBoxServiceAddr.Name = "TextBoxServiceAddr"
        Me.TextBoxServiceAddr.Size = New System.Drawing.Size(136, 21)
        Me.TextBoxServiceAddr.TabIndex = 13
        '
        'YLabelServiceAddr
        '
        Me.YLabelServiceAddr.AutoSize = True
        Me.YLabelServiceAddr.BackColor = System.Drawing.Color.Transparent
        Me.YLabelServiceAddr.Location = New System.Drawing.Point(1, 96)
        Me.YLabelServiceAddr.Name = "YLabelServiceAddr"
        Me.YLabelServiceAddr.Size = New System.Drawing.Size(47, 12)
        Me.YLabelServiceAddr.TabIndex = 12
        Me.YLabelServiceAddr.Text = "服务地:"
        '
        'Label3GMemo
        '
        Me.Label3GMemo.Location = New System.Drawing.Point(1, 62)
        Me.Label3GMemo.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3GMemo.Name = "Label3GMemo"
        Me.Label3GMemo.Size = New System.Drawing.Size(358, 28)
        Me.Label3GMemo.TabIndex = 11
        Me.Label3GMemo.Text = "类似：http://track.example/default.aspx?carNum=123456，邮政编码中输入3G终端ID，如无，则按车牌号"
        '
        'TextBox3GCall
        '
        Me.TextBox3GCall.Location = New System.Drawing.Point(80, 38)
        Me.TextBox3GCall.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox3GCall.Name = "TextBox3GCall"
        Me.TextBox3GCall.Size = New System.Drawing.Size(136, 21)
        Me.TextBox3GCall.TabIndex = 9
        '
        'Label3GCall
        '
        Me.Label3GCall.AutoSize = True
        Me.Label3GCall.Location = New System.Drawing.Point(1, 38)
        Me.Label3GCall.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3GCall.Name = "Label3GCall"
        Me.Label3GCall.Size = New System.Drawing.Size(53, 12)
        Me.Label3GCall.TabIndex = 8
        Me.Label3GCall.Text = "3G调用："
        '
        'ClassMyTabPageAppTitle
        '
        Me.ClassMyTabPageAppTitle.Controls.Add(Me.Panel4)
        Me.ClassMyTabPageAppTitle.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageAppTitle.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageAppTitle.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageAppTitle.Name = "ClassMyTabPageAppTitle"
        Me.ClassMyTabPageAppTitle.Size = New System.Drawing.Size(363, 218)
        Me.ClassMyTabPageAppTitle.TabIndex = 1
        Me.ClassMyTabPageAppTitle.Text = "个性配置"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.Controls.Add(Me.YGroupBox2)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel4.Size = New System.Drawing.Size(363, 218)
        Me.Panel4.TabIndex = 4
        '
        'YGroupBox2
        '
        Me.YGroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox2.BackgroundImage = CType(resources.GetObject("YGroupBox2.BackgroundImage"), System.Drawing.Image)
        Me.YGroupBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YGroupBox2.Controls.Add(Me.CheckBoxIsPopupPhoto)
        Me.YGroupBox2.Controls.Add(Me.LabelAppTitle)
        Me.YGroupBox2.Controls.Add(Me.CheckBoxIsCheckLoadon)
        Me.YGroupBox2.Controls.Add(Me.CheckBoxShowDailyReport)
        Me.YGroupBox2.Controls.Add(Me.CheckBoxShowCheckAll)
        Me.YGroupBox2.Controls.Add(Me.CheckBoxExtendReportTemp)
        Me.YGroupBox2.Controls.Add(Me.CheckBoxVehicleTree)
        Me.YGroupBox2.Controls.Add(Me.TextBoxAppTitle)
        Me.YGroupBox2.Controls.Add(Me.CheckBoxOilPercent)
        Me.YGroupBox2.Controls.Add(Me.CheckBoxNormalOilReportByTime)
        Me.YGroupBox2.Controls.Add(Me.CheckBoxMonitorTool)
        Me.YGroupBox2.Controls.Add(Me.LabelUserName)
        Me.YGroupBox2.Controls.Add(Me.CheckBoxExitClr)
        Me.YGroupBox2.Controls.Add(Me.CheckBoxOilCorrect)
        Me.YGroupBox2.Controls.Add(Me.TextBoxUserName)
        Me.YGroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox2.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox2.Location = New System.Drawing.Point(1, 1)
        Me.YGroupBox2.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.YGroupBox2.Name = "YGroupBox2"
        Me.YGroupBox2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.YGroupBox2.Size = New System.Drawing.Size(361, 216)
        Me.YGroupBox2.TabIndex = 16
        Me.YGroupBox2.TabStop = False
        '
        'CheckBoxIsPopupPhoto
        '
        Me.CheckBoxIsPopupPhoto.AutoSize = True
        Me.CheckBoxIsPopupPhoto.Location = New System.Drawing.Point(56, 185)
        Me.CheckBoxIsPopupPhoto.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxIsPopupPhoto.Name = "CheckBoxIsPopupPhoto"
        Me.CheckBoxIsPopupPhoto.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxIsPopupPhoto.TabIndex = 16
        Me.CheckBoxIsPopupPhoto.Text = "弹出拍照图片"
        Me.CheckBoxIsPopupPhoto.UseVisualStyleBackColor = True
        '
        'ClassMyTabPagePopup
        '
        Me.ClassMyTabPagePopup.Controls.Add(Me.Panel5)
        Me.ClassMyTabPagePopup.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPagePopup.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPagePopup.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPagePopup.Name = "ClassMyTabPagePopup"
        Me.ClassMyTabPagePopup.Size = New System.Drawing.Size(363, 218)
        Me.ClassMyTabPagePopup.TabIndex = 0
        Me.ClassMyTabPagePopup.Text = "弹出提示"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Transparent
        Me.Panel5.Controls.Add(Me.YGroupBox3)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel5.Size = New System.Drawing.Size(363, 218)
        Me.Panel5.TabIndex = 5
        '
        'YGroupBox3
        '
        Me.YGroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox3.BackgroundImage = CType(resources.GetObject("YGroupBox3.BackgroundImage"), System.Drawing.Image)
        Me.YGroupBox3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YGroupBox3.Controls.Add(Me.MaskedTextBoxEmergencyPhone)
        Me.YGroupBox3.Controls.Add(Me.YLabelEmgencyPhone)
        Me.YGroupBox3.Controls.Add(Me.CheckBoxAlertPop)
        Me.YGroupBox3.Controls.Add(Me.CheckBoxIsPopupEmergyAlert)
        Me.YGroupBox3.Controls.Add(Me.CheckBoxOfflinePop)
        Me.YGroupBox3.Controls.Add(Me.CheckBoxMsgPop)
        Me.YGroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox3.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox3.Location = New System.Drawing.Point(1, 1)
        Me.YGroupBox3.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.YGroupBox3.Name = "YGroupBox3"
        Me.YGroupBox3.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.YGroupBox3.Size = New System.Drawing.Size(361, 216)
        Me.YGroupBox3.TabIndex = 5
        Me.YGroupBox3.TabStop = False
        '
        'MaskedTextBoxEmergencyPhone
        '
        Me.MaskedTextBoxEmergencyPhone.Location = New System.Drawing.Point(126, 67)
        Me.MaskedTextBoxEmergencyPhone.Mask = "00000000000"
        Me.MaskedTextBoxEmergencyPhone.Name = "MaskedTextBoxEmergencyPhone"
        Me.MaskedTextBoxEmergencyPhone.Size = New System.Drawing.Size(100, 21)
        Me.MaskedTextBoxEmergencyPhone.TabIndex = 6
        '
        'YLabelEmgencyPhone
        '
        Me.YLabelEmgencyPhone.AutoSize = True
        Me.YLabelEmgencyPhone.BackColor = System.Drawing.Color.Transparent
        Me.YLabelEmgencyPhone.Location = New System.Drawing.Point(39, 67)
        Me.YLabelEmgencyPhone.Name = "YLabelEmgencyPhone"
        Me.YLabelEmgencyPhone.Size = New System.Drawing.Size(65, 12)
        Me.YLabelEmgencyPhone.TabIndex = 5
        Me.YLabelEmgencyPhone.Text = "紧急电话："
        '
        'CheckBoxIsPopupEmergyAlert
        '
        Me.CheckBoxIsPopupEmergyAlert.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxIsPopupEmergyAlert.Location = New System.Drawing.Point(39, 43)
        Me.CheckBoxIsPopupEmergyAlert.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxIsPopupEmergyAlert.Name = "CheckBoxIsPopupEmergyAlert"
        Me.CheckBoxIsPopupEmergyAlert.Size = New System.Drawing.Size(114, 18)
        Me.CheckBoxIsPopupEmergyAlert.TabIndex = 4
        Me.CheckBoxIsPopupEmergyAlert.Text = "弹出紧急报警框"
        Me.CheckBoxIsPopupEmergyAlert.UseVisualStyleBackColor = False
        '
        'TabPageAlertDisplay
        '
        Me.TabPageAlertDisplay.Controls.Add(Me.Panel6)
        Me.TabPageAlertDisplay.ForeColor = System.Drawing.Color.Black
        Me.TabPageAlertDisplay.Location = New System.Drawing.Point(1, 19)
        Me.TabPageAlertDisplay.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageAlertDisplay.Name = "TabPageAlertDisplay"
        Me.TabPageAlertDisplay.Size = New System.Drawing.Size(363, 218)
        Me.TabPageAlertDisplay.TabIndex = 5
        Me.TabPageAlertDisplay.Text = "报警提示"
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.Transparent
        Me.Panel6.Controls.Add(Me.GroupBoxAlertDisplay)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel6.Size = New System.Drawing.Size(363, 218)
        Me.Panel6.TabIndex = 6
        '
        'TabItem2
        '
        Me.TabItem2.Controls.Add(Me.ClassMyTabPageCfgMe)
        Me.TabItem2.ForeColor = System.Drawing.Color.Black
        Me.TabItem2.Location = New System.Drawing.Point(1, 19)
        Me.TabItem2.Margin = New System.Windows.Forms.Padding(2)
        Me.TabItem2.Name = "TabItem2"
        Me.TabItem2.Size = New System.Drawing.Size(363, 218)
        Me.TabItem2.TabIndex = 7
        Me.TabItem2.Text = "自定内容"
        '
        'ClassMyTabPageCfgMe
        '
        Me.ClassMyTabPageCfgMe.BackColor = System.Drawing.Color.Transparent
        Me.ClassMyTabPageCfgMe.Controls.Add(Me.GroupBoxLoadOn)
        Me.ClassMyTabPageCfgMe.Controls.Add(Me.GroupBoxInterval)
        Me.ClassMyTabPageCfgMe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClassMyTabPageCfgMe.Location = New System.Drawing.Point(0, 0)
        Me.ClassMyTabPageCfgMe.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageCfgMe.Name = "ClassMyTabPageCfgMe"
        Me.ClassMyTabPageCfgMe.Padding = New System.Windows.Forms.Padding(1)
        Me.ClassMyTabPageCfgMe.Size = New System.Drawing.Size(363, 218)
        Me.ClassMyTabPageCfgMe.TabIndex = 7
        '
        'ClassMyTabPageMonitorCfg
        '
        Me.ClassMyTabPageMonitorCfg.Controls.Add(Me.Panel8)
        Me.ClassMyTabPageMonitorCfg.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageMonitorCfg.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageMonitorCfg.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageMonitorCfg.Name = "ClassMyTabPageMonitorCfg"
        Me.ClassMyTabPageMonitorCfg.Size = New System.Drawing.Size(363, 218)
        Me.ClassMyTabPageMonitorCfg.TabIndex = 6
        Me.ClassMyTabPageMonitorCfg.Text = "实时监控显示"
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.Transparent
        Me.Panel8.Controls.Add(Me.UserControlDisplayMonitor1)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel8.Size = New System.Drawing.Size(363, 218)
        Me.Panel8.TabIndex = 8
        '
        'ClassMyTabPageReportSet
        '
        Me.ClassMyTabPageReportSet.Controls.Add(Me.Panel7)
        Me.ClassMyTabPageReportSet.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageReportSet.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageReportSet.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageReportSet.Name = "ClassMyTabPageReportSet"
        Me.ClassMyTabPageReportSet.Size = New System.Drawing.Size(363, 218)
        Me.ClassMyTabPageReportSet.TabIndex = 8
        Me.ClassMyTabPageReportSet.Text = "报表设置"
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.Transparent
        Me.Panel7.Controls.Add(Me.GroupBox1)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel7.Size = New System.Drawing.Size(363, 218)
        Me.Panel7.TabIndex = 9
        '
        'ClassMyTabPageUserConfig2
        '
        Me.ClassMyTabPageUserConfig2.Controls.Add(Me.Panel9)
        Me.ClassMyTabPageUserConfig2.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageUserConfig2.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageUserConfig2.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageUserConfig2.Name = "ClassMyTabPageUserConfig2"
        Me.ClassMyTabPageUserConfig2.Size = New System.Drawing.Size(363, 218)
        Me.ClassMyTabPageUserConfig2.TabIndex = 9
        Me.ClassMyTabPageUserConfig2.Text = "自定义2"
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.Transparent
        Me.Panel9.Controls.Add(Me.YGroupBox4)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel9.Size = New System.Drawing.Size(363, 218)
        Me.Panel9.TabIndex = 10
        '
        'YGroupBox4
        '
        Me.YGroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox4.BackgroundImage = CType(resources.GetObject("YGroupBox4.BackgroundImage"), System.Drawing.Image)
        Me.YGroupBox4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YGroupBox4.Controls.Add(Me.UserControlUserConfigVoltage)
        Me.YGroupBox4.Controls.Add(Me.UserControlUserConfigAltitude)
        Me.YGroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox4.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox4.Location = New System.Drawing.Point(1, 1)
        Me.YGroupBox4.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.YGroupBox4.Name = "YGroupBox4"
        Me.YGroupBox4.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.YGroupBox4.Size = New System.Drawing.Size(361, 216)
        Me.YGroupBox4.TabIndex = 15
        Me.YGroupBox4.TabStop = False
        '
        'TabPageVoiceBox
        '
        Me.TabPageVoiceBox.Controls.Add(Me.YGroupBoxVoiceBox)
        Me.TabPageVoiceBox.Location = New System.Drawing.Point(1, 19)
        Me.TabPageVoiceBox.Name = "TabPageVoiceBox"
        Me.TabPageVoiceBox.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageVoiceBox.Size = New System.Drawing.Size(363, 218)
        Me.TabPageVoiceBox.TabIndex = 10
        Me.TabPageVoiceBox.Text = "语音盒"
        Me.TabPageVoiceBox.UseVisualStyleBackColor = True
        '
        'YGroupBoxVoiceBox
        '
        Me.YGroupBoxVoiceBox.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBoxVoiceBox.Controls.Add(Me.YLabelVoiceBoxFileSavePath)
        Me.YGroupBoxVoiceBox.Controls.Add(Me.YnButtonOpenVoiceBoxWav)
        Me.YGroupBoxVoiceBox.Controls.Add(Me.TextBoxVoiceBoxWavePath)
        Me.YGroupBoxVoiceBox.Controls.Add(Me.YLabel2)
        Me.YGroupBoxVoiceBox.Controls.Add(Me.CheckBoxIsOpenVoiceBox)
        Me.YGroupBoxVoiceBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBoxVoiceBox.ForeColor = System.Drawing.Color.Black
        Me.YGroupBoxVoiceBox.Location = New System.Drawing.Point(3, 3)
        Me.YGroupBoxVoiceBox.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.YGroupBoxVoiceBox.Name = "YGroupBoxVoiceBox"
        Me.YGroupBoxVoiceBox.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.YGroupBoxVoiceBox.Size = New System.Drawing.Size(357, 212)
        Me.YGroupBoxVoiceBox.TabIndex = 0
        Me.YGroupBoxVoiceBox.TabStop = False
        '
        'YLabelVoiceBoxFileSavePath
        '
        Me.YLabelVoiceBoxFileSavePath.BackColor = System.Drawing.Color.Transparent
        Me.YLabelVoiceBoxFileSavePath.Location = New System.Drawing.Point(37, 68)
        Me.YLabelVoiceBoxFileSavePath.Name = "YLabelVoiceBoxFileSavePath"
        Me.YLabelVoiceBoxFileSavePath.Size = New System.Drawing.Size(244, 62)
        Me.YLabelVoiceBoxFileSavePath.TabIndex = 4
        '
        'YnButtonOpenVoiceBoxWav
        '
        Me.YnButtonOpenVoiceBoxWav.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonOpenVoiceBoxWav.BackgroundImage = CType(resources.GetObject("YnButtonOpenVoiceBoxWav.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonOpenVoiceBoxWav.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonOpenVoiceBoxWav.FlatAppearance.BorderSize = 0
        Me.YnButtonOpenVoiceBoxWav.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonOpenVoiceBoxWav.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonOpenVoiceBoxWav.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonOpenVoiceBoxWav.ForeColor = System.Drawing.Color.Black
        Me.YnButtonOpenVoiceBoxWav.Location = New System.Drawing.Point(288, 35)
        Me.YnButtonOpenVoiceBoxWav.Name = "YnButtonOpenVoiceBoxWav"
        Me.YnButtonOpenVoiceBoxWav.Size = New System.Drawing.Size(35, 23)
        Me.YnButtonOpenVoiceBoxWav.TabIndex = 3
        Me.YnButtonOpenVoiceBoxWav.Text = "..."
        Me.YnButtonOpenVoiceBoxWav.UseVisualStyleBackColor = False
        '
        'TextBoxVoiceBoxWavePath
        '
        Me.TextBoxVoiceBoxWavePath.Location = New System.Drawing.Point(77, 35)
        Me.TextBoxVoiceBoxWavePath.Name = "TextBoxVoiceBoxWavePath"
        Me.TextBoxVoiceBoxWavePath.Size = New System.Drawing.Size(204, 21)
        Me.TextBoxVoiceBoxWavePath.TabIndex = 2
        '
        'YLabel2
        '
        Me.YLabel2.AutoSize = True
        Me.YLabel2.BackColor = System.Drawing.Color.Transparent
        Me.YLabel2.Location = New System.Drawing.Point(35, 35)
        Me.YLabel2.Name = "YLabel2"
        Me.YLabel2.Size = New System.Drawing.Size(35, 12)
        Me.YLabel2.TabIndex = 1
        Me.YLabel2.Text = "彩铃:"
        '
        'CheckBoxIsOpenVoiceBox
        '
        Me.CheckBoxIsOpenVoiceBox.AutoSize = True
        Me.CheckBoxIsOpenVoiceBox.Location = New System.Drawing.Point(35, 12)
        Me.CheckBoxIsOpenVoiceBox.Name = "CheckBoxIsOpenVoiceBox"
        Me.CheckBoxIsOpenVoiceBox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CheckBoxIsOpenVoiceBox.Size = New System.Drawing.Size(108, 16)
        Me.CheckBoxIsOpenVoiceBox.TabIndex = 0
        Me.CheckBoxIsOpenVoiceBox.Text = "是否打开语音盒"
        Me.CheckBoxIsOpenVoiceBox.UseVisualStyleBackColor = True
        '
        'PanelEx2
        '
        Me.PanelEx2.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx2.Controls.Add(Me.ButtonSaveConfig)
        Me.PanelEx2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx2.Location = New System.Drawing.Point(2, 244)
        Me.PanelEx2.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelEx2.Name = "PanelEx2"
        Me.PanelEx2.Size = New System.Drawing.Size(365, 28)
        Me.PanelEx2.TabIndex = 5
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.DefaultExt = "*.wav"
        Me.OpenFileDialog.FileName = "叫车彩铃"
        Me.OpenFileDialog.Filter = "wave文件|*.wav"
        Me.OpenFileDialog.Title = "打开彩铃文件"
        '
        'MaskedTextBoxSearchMaxRadius
        '
        Me.MaskedTextBoxSearchMaxRadius.Location = New System.Drawing.Point(182, 122)
        Me.MaskedTextBoxSearchMaxRadius.Mask = "9999"
        Me.MaskedTextBoxSearchMaxRadius.Name = "MaskedTextBoxSearchMaxRadius"
        Me.MaskedTextBoxSearchMaxRadius.Size = New System.Drawing.Size(34, 21)
        Me.MaskedTextBoxSearchMaxRadius.TabIndex = 19
        Me.MaskedTextBoxSearchMaxRadius.Text = "1000"
        '
        'LabelSplitter
        '
        Me.LabelSplitter.AutoSize = True
        Me.LabelSplitter.Location = New System.Drawing.Point(152, 128)
        Me.LabelSplitter.Name = "LabelSplitter"
        Me.LabelSplitter.Size = New System.Drawing.Size(11, 12)
        Me.LabelSplitter.TabIndex = 20
        Me.LabelSplitter.Text = "-"
        '
        'LabelSearchMinVehicleCount
        '
        Me.LabelSearchMinVehicleCount.AutoSize = True
        Me.LabelSearchMinVehicleCount.Location = New System.Drawing.Point(222, 125)
        Me.LabelSearchMinVehicleCount.Name = "LabelSearchMinVehicleCount"
        Me.LabelSearchMinVehicleCount.Size = New System.Drawing.Size(71, 12)
        Me.LabelSearchMinVehicleCount.TabIndex = 21
        Me.LabelSearchMinVehicleCount.Text = "最小车辆数:"
        '
        'MaskedTextBoxSearchMinVehicleCount
        '
        Me.MaskedTextBoxSearchMinVehicleCount.Location = New System.Drawing.Point(295, 122)
        Me.MaskedTextBoxSearchMinVehicleCount.Mask = "99999"
        Me.MaskedTextBoxSearchMinVehicleCount.Name = "MaskedTextBoxSearchMinVehicleCount"
        Me.MaskedTextBoxSearchMinVehicleCount.Size = New System.Drawing.Size(42, 21)
        Me.MaskedTextBoxSearchMinVehicleCount.TabIndex = 22
        Me.MaskedTextBoxSearchMinVehicleCount.Text = "5"
        Me.MaskedTextBoxSearchMinVehicleCount.ValidatingType = GetType(Integer)
        '
        'FrmSystemConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(369, 274)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = My.Resources.Resources.gpsico
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSystemConfig"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "参数设置"
        Me.TopMost = True
        Me.GroupBoxCarConfig.ResumeLayout(False)
        Me.GroupBoxCarConfig.PerformLayout()
        Me.GroupBoxAlertDisplay.ResumeLayout(False)
        Me.GroupBoxAlertDisplay.PerformLayout()
        Me.GroupBoxLoadOn.ResumeLayout(False)
        Me.GroupBoxLoadOn.PerformLayout()
        Me.GroupBoxInterval.ResumeLayout(False)
        Me.GroupBoxInterval.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControlSystemConfig.ResumeLayout(False)
        Me.ClassMyTabPageSoundConfig.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ClassMyTabPageCarConfig.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ClassMyTabPageServerConfig.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.YGroupBox1.ResumeLayout(False)
        Me.YGroupBox1.PerformLayout()
        Me.ClassMyTabPageAppTitle.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.YGroupBox2.ResumeLayout(False)
        Me.YGroupBox2.PerformLayout()
        Me.ClassMyTabPagePopup.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.YGroupBox3.ResumeLayout(False)
        Me.YGroupBox3.PerformLayout()
        Me.TabPageAlertDisplay.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.TabItem2.ResumeLayout(False)
        Me.ClassMyTabPageCfgMe.ResumeLayout(False)
        Me.ClassMyTabPageMonitorCfg.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.ClassMyTabPageReportSet.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.ClassMyTabPageUserConfig2.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.YGroupBox4.ResumeLayout(False)
        Me.TabPageVoiceBox.ResumeLayout(False)
        Me.YGroupBoxVoiceBox.ResumeLayout(False)
        Me.YGroupBoxVoiceBox.PerformLayout()
        Me.PanelEx2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
