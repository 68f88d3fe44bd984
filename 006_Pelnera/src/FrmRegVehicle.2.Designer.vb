Partial Class FrmRegVehicle
    Inherits WindowsControlLibrary.MyControls.YWinForm

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRegVehicle))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.GroupBoxVehicleInfo = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.txtVehicleNO = New System.Windows.Forms.ComboBox()
        Me.LabelLblValideDate = New System.Windows.Forms.Label()
        Me.LabelValideDate = New System.Windows.Forms.Label()
        Me.LabelMemo = New System.Windows.Forms.Label()
        Me.TextBoxMemo = New System.Windows.Forms.TextBox()
        Me.ButtonDriverInfo = New WindowsControlLibrary.MyControls.YNButton()
        Me.MaskedTextBoxYZBM = New System.Windows.Forms.TextBox()
        Me.ButtonComOilSet = New WindowsControlLibrary.MyControls.YNButton()
        Me.LabelYZBM = New WindowsControlLibrary.MyControls.YLabel()
        Me.MaskedTextBoxSecondUserPhone = New System.Windows.Forms.MaskedTextBox()
        Me.TextBoxEmail = New System.Windows.Forms.TextBox()
        Me.LabelEmail = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelSecondUserPhone = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxSecondUserName = New System.Windows.Forms.TextBox()
        Me.LabelSecondUserName = New WindowsControlLibrary.MyControls.YLabel()
        Me.MaskedTextBoxFirstUserPhone = New System.Windows.Forms.MaskedTextBox()
        Me.LabelFirstUserPhone = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxFirstUserName = New System.Windows.Forms.TextBox()
        Me.LabelFirstUsername = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxSex = New System.Windows.Forms.ComboBox()
        Me.Label1 = New WindowsControlLibrary.MyControls.YLabel()
        Me.txtFaDongJiHao = New System.Windows.Forms.TextBox()
        Me.ComboBoxCarModel = New System.Windows.Forms.ComboBox()
        Me.ButtonDistanceTips = New WindowsControlLibrary.MyControls.YNButton()
        Me.lblVehicleNO = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxVsn = New System.Windows.Forms.TextBox()
        Me.lblTerminalID = New WindowsControlLibrary.MyControls.YLabel()
        Me.ButtonShowOilOmSet = New WindowsControlLibrary.MyControls.YNButton()
        Me.ComboBoxCarColor = New System.Windows.Forms.ComboBox()
        Me.txtQueryPWD = New System.Windows.Forms.MaskedTextBox()
        Me.txtOwnerID = New System.Windows.Forms.MaskedTextBox()
        Me.txtFullCostOil = New System.Windows.Forms.MaskedTextBox()
        Me.txtServerCharge = New System.Windows.Forms.MaskedTextBox()
        Me.txtHalfCostOil = New System.Windows.Forms.MaskedTextBox()
        Me.txtEmptyCostOil = New System.Windows.Forms.MaskedTextBox()
        Me.lblGongSi = New WindowsControlLibrary.MyControls.YLabel()
        Me.CheckBoxVehicleEnableState = New System.Windows.Forms.CheckBox()
        Me.txtOwnerMobileTelephone = New System.Windows.Forms.MaskedTextBox()
        Me.lblHalfCostOil = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelCarColor = New WindowsControlLibrary.MyControls.YLabel()
        Me.lblVehicleEnableState = New WindowsControlLibrary.MyControls.YLabel()
        Me.lblVehicleType = New WindowsControlLibrary.MyControls.YLabel()
        Me.lblEmptyCostOil = New WindowsControlLibrary.MyControls.YLabel()
        Me.lblFullCostOil = New WindowsControlLibrary.MyControls.YLabel()
        Me.lblQueryPWD = New WindowsControlLibrary.MyControls.YLabel()
        Me.lblSimNO = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelCarModel = New WindowsControlLibrary.MyControls.YLabel()
        Me.lblCheJiaHao = New WindowsControlLibrary.MyControls.YLabel()
        Me.txtOwnerAddress = New System.Windows.Forms.TextBox()
        Me.CheckBoxHasBaoXian = New System.Windows.Forms.CheckBox()
        Me.txtOwner = New System.Windows.Forms.TextBox()
        Me.lblFaDongJiHao = New WindowsControlLibrary.MyControls.YLabel()
        Me.DateTimePickerEndServerTime = New System.Windows.Forms.DateTimePicker()
        Me.lblOwnerMobileTelephone = New WindowsControlLibrary.MyControls.YLabel()
        Me.txtTerminalID = New System.Windows.Forms.TextBox()
        Me.DateTimePickerRegisterTime = New System.Windows.Forms.DateTimePicker()
        Me.lblOwnerID = New WindowsControlLibrary.MyControls.YLabel()
        Me.lblOwnerAddress = New WindowsControlLibrary.MyControls.YLabel()
        Me.txtGongSi = New System.Windows.Forms.TextBox()
        Me.txtCheJiaHao = New System.Windows.Forms.TextBox()
        Me.txtSimNO = New System.Windows.Forms.MaskedTextBox()
        Me.lblServerCharge = New WindowsControlLibrary.MyControls.YLabel()
        Me.lblOwner = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelGroupName = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxGroupName = New System.Windows.Forms.ComboBox()
        Me.ComboBoxVehicleType = New System.Windows.Forms.ComboBox()
        Me.lblEndServerTime = New WindowsControlLibrary.MyControls.YLabel()
        Me.lblRegisterTime = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxSearchVehicle = New System.Windows.Forms.ComboBox()
        Me.ComboBoxGroup = New System.Windows.Forms.ComboBox()
        Me.ButtonExportExcel = New WindowsControlLibrary.MyControls.YNButton()
        Me.LabelRegGroupName = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelVehicleName = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxVehicle = New System.Windows.Forms.ComboBox()
        Me.ButtonExport = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonPositionCurrentCar = New WindowsControlLibrary.MyControls.YNButton()
        Me.CheckBoxDeleteFromDB = New System.Windows.Forms.CheckBox()
        Me.btnRegNew = New WindowsControlLibrary.MyControls.YNButton()
        Me.btnDelete = New WindowsControlLibrary.MyControls.YNButton()
        Me.btnModify = New WindowsControlLibrary.MyControls.YNButton()
        Me.DataGridViewList = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ColGroupName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnVsn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVehicleName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTerminalID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGongSi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSimNO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVehicleType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCheJiaHao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnCarModel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnCarColor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOwner = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOwnerAddress = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOwnerMobileTelephone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnSex = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnFirstUsername = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnFirstUserPhone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnSecondUsername = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnSecondUserPhone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnEmail = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnYZBM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColOwnerId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColFaDongJiHao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COLRegisterTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEndServerTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colServerCharge = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colQueryPWD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEmptyCostOil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHalfCostOil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFullCostOil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVehicleEnableState = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnBaoXian = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColumnMemoInfo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnValideDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BackgroundWorkerFrmRegVehicle = New System.ComponentModel.BackgroundWorker()
        Me.ToolTipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.GroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.GroupBoxVehicleInfo.SuspendLayout()
        CType(Me.DataGridViewList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxVehicleInfo
        '
        Me.GroupBoxVehicleInfo.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxVehicleInfo.BackgroundImage = CType(resources.GetObject("GroupBoxVehicleInfo.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxVehicleInfo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtVehicleNO)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.LabelLblValideDate)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.LabelValideDate)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.LabelMemo)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.TextBoxMemo)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.ButtonDriverInfo)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.MaskedTextBoxYZBM)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.ButtonComOilSet)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.LabelYZBM)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.MaskedTextBoxSecondUserPhone)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.TextBoxEmail)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.LabelEmail)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.LabelSecondUserPhone)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.TextBoxSecondUserName)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.LabelSecondUserName)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.MaskedTextBoxFirstUserPhone)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.LabelFirstUserPhone)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.TextBoxFirstUserName)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.LabelFirstUsername)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.ComboBoxSex)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.Label1)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtFaDongJiHao)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.ComboBoxCarModel)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.ButtonDistanceTips)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblVehicleNO)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.TextBoxVsn)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblTerminalID)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.ButtonShowOilOmSet)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.ComboBoxCarColor)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtQueryPWD)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtOwnerID)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtFullCostOil)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtServerCharge)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtHalfCostOil)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtEmptyCostOil)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblGongSi)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.CheckBoxVehicleEnableState)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtOwnerMobileTelephone)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblHalfCostOil)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.LabelCarColor)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblVehicleEnableState)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblVehicleType)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblEmptyCostOil)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblFullCostOil)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblQueryPWD)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblSimNO)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.LabelCarModel)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblCheJiaHao)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtOwnerAddress)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.CheckBoxHasBaoXian)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtOwner)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblFaDongJiHao)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.DateTimePickerEndServerTime)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblOwnerMobileTelephone)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtTerminalID)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.DateTimePickerRegisterTime)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblOwnerID)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblOwnerAddress)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtGongSi)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtCheJiaHao)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.txtSimNO)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblServerCharge)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblOwner)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.LabelGroupName)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.ComboBoxGroupName)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.ComboBoxVehicleType)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblEndServerTime)
        Me.GroupBoxVehicleInfo.Controls.Add(Me.lblRegisterTime)
        Me.GroupBoxVehicleInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxVehicleInfo.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxVehicleInfo.Location = New System.Drawing.Point(0, 3)
        Me.GroupBoxVehicleInfo.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxVehicleInfo.Name = "GroupBoxVehicleInfo"
        Me.GroupBoxVehicleInfo.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxVehicleInfo.Size = New System.Drawing.Size(818, 237)
        Me.GroupBoxVehicleInfo.TabIndex = 65
        Me.GroupBoxVehicleInfo.TabStop = False
        Me.GroupBoxVehicleInfo.Text = "车辆信息"
        '
        'txtVehicleNO
        '
        Me.txtVehicleNO.FormattingEnabled = True
        Me.txtVehicleNO.Location = New System.Drawing.Point(66, 48)
        Me.txtVehicleNO.Margin = New System.Windows.Forms.Padding(2)
        Me.txtVehicleNO.Name = "txtVehicleNO"
        Me.txtVehicleNO.Size = New System.Drawing.Size(100, 20)
        Me.txtVehicleNO.TabIndex = 90
        '
        'LabelLblValideDate
        '
        Me.LabelLblValideDate.AutoSize = True
        Me.LabelLblValideDate.Location = New System.Drawing.Point(250, 211)
        Me.LabelLblValideDate.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelLblValideDate.Name = "LabelLblValideDate"
        Me.LabelLblValideDate.Size = New System.Drawing.Size(17, 12)
        Me.LabelLblValideDate.TabIndex = 89
        Me.LabelLblValideDate.Text = "天"
        '
        'LabelValideDate
        '
        Me.LabelValideDate.AutoSize = True
        Me.LabelValideDate.Location = New System.Drawing.Point(195, 210)
        Me.LabelValideDate.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelValideDate.Name = "LabelValideDate"
        Me.LabelValideDate.Size = New System.Drawing.Size(65, 12)
        Me.LabelValideDate.TabIndex = 88
        Me.LabelValideDate.Text = "有效日期："
        '
        'LabelMemo
        '
        Me.LabelMemo.AutoSize = True
        Me.LabelMemo.Location = New System.Drawing.Point(544, 180)
        Me.LabelMemo.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelMemo.Name = "LabelMemo"
        Me.LabelMemo.Size = New System.Drawing.Size(35, 12)
        Me.LabelMemo.TabIndex = 87
        Me.LabelMemo.Text = "备注:"
        '
        'TextBoxMemo
        '
        Me.TextBoxMemo.Location = New System.Drawing.Point(590, 180)
        Me.TextBoxMemo.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxMemo.Multiline = True
        Me.TextBoxMemo.Name = "TextBoxMemo"
        Me.TextBoxMemo.Size = New System.Drawing.Size(218, 49)
        Me.TextBoxMemo.TabIndex = 86
        '
        'ButtonDriverInfo
        '
        Me.ButtonDriverInfo.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDriverInfo.BackColor = System.Drawing.Color.Transparent
        Me.ButtonDriverInfo.BackgroundImage = CType(resources.GetObject("ButtonDriverInfo.BackgroundImage"), System.Drawing.Image)
        Me.ButtonDriverInfo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonDriverInfo.Enabled = False
        Me.ButtonDriverInfo.FlatAppearance.BorderSize = 0
        Me.ButtonDriverInfo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonDriverInfo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonDriverInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDriverInfo.ForeColor = System.Drawing.Color.Black
        Me.ButtonDriverInfo.Location = New System.Drawing.Point(457, 198)
        Me.ButtonDriverInfo.Name = "ButtonDriverInfo"
        Me.ButtonDriverInfo.Size = New System.Drawing.Size(68, 24)
        Me.ButtonDriverInfo.TabIndex = 85
        Me.ButtonDriverInfo.Text = "司机信息"
        Me.ButtonDriverInfo.UseVisualStyleBackColor = False
        '
        'MaskedTextBoxYZBM
        '
        Me.MaskedTextBoxYZBM.Location = New System.Drawing.Point(590, 153)
        Me.MaskedTextBoxYZBM.Name = "MaskedTextBoxYZBM"
        Me.MaskedTextBoxYZBM.Size = New System.Drawing.Size(100, 21)
        Me.MaskedTextBoxYZBM.TabIndex = 84
        '
        'ButtonComOilSet
        '
        Me.ButtonComOilSet.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonComOilSet.BackColor = System.Drawing.Color.Transparent
        Me.ButtonComOilSet.BackgroundImage = CType(resources.GetObject("ButtonComOilSet.BackgroundImage"), System.Drawing.Image)
        Me.ButtonComOilSet.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonComOilSet.FlatAppearance.BorderSize = 0
        Me.ButtonComOilSet.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonComOilSet.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonComOilSet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonComOilSet.ForeColor = System.Drawing.Color.Black
        Me.ButtonComOilSet.Location = New System.Drawing.Point(383, 198)
        Me.ButtonComOilSet.Name = "ButtonComOilSet"
        Me.ButtonComOilSet.Size = New System.Drawing.Size(68, 24)
        Me.ButtonComOilSet.TabIndex = 83
        Me.ButtonComOilSet.Text = "串口油耗"
        Me.ButtonComOilSet.UseVisualStyleBackColor = False
        '
        'LabelYZBM
        '
        Me.LabelYZBM.AutoSize = True
        Me.LabelYZBM.BackColor = System.Drawing.Color.Transparent
        Me.LabelYZBM.Location = New System.Drawing.Point(527, 159)
        Me.LabelYZBM.Name = "LabelYZBM"
        Me.LabelYZBM.Size = New System.Drawing.Size(65, 12)
        Me.LabelYZBM.TabIndex = 81
        Me.LabelYZBM.Text = "邮政编码："
        '
        'MaskedTextBoxSecondUserPhone
        '
        Me.MaskedTextBoxSecondUserPhone.Location = New System.Drawing.Point(590, 102)
        Me.MaskedTextBoxSecondUserPhone.Mask = "900000000000"
        Me.MaskedTextBoxSecondUserPhone.Name = "MaskedTextBoxSecondUserPhone"
        Me.MaskedTextBoxSecondUserPhone.Size = New System.Drawing.Size(100, 21)
        Me.MaskedTextBoxSecondUserPhone.TabIndex = 80
        '
        'TextBoxEmail
        '
        Me.TextBoxEmail.Location = New System.Drawing.Point(590, 130)
        Me.TextBoxEmail.Name = "TextBoxEmail"
        Me.TextBoxEmail.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxEmail.TabIndex = 79
        '
        'LabelEmail
        '
        Me.LabelEmail.AutoSize = True
        Me.LabelEmail.BackColor = System.Drawing.Color.Transparent
        Me.LabelEmail.Location = New System.Drawing.Point(530, 133)
        Me.LabelEmail.Name = "LabelEmail"
        Me.LabelEmail.Size = New System.Drawing.Size(41, 12)
        Me.LabelEmail.TabIndex = 78
        Me.LabelEmail.Text = "EMAIL:"
        '
        'LabelSecondUserPhone
        '
        Me.LabelSecondUserPhone.AutoSize = True
        Me.LabelSecondUserPhone.BackColor = System.Drawing.Color.Transparent
        Me.LabelSecondUserPhone.Location = New System.Drawing.Point(530, 105)
        Me.LabelSecondUserPhone.Name = "LabelSecondUserPhone"
        Me.LabelSecondUserPhone.Size = New System.Drawing.Size(41, 12)
        Me.LabelSecondUserPhone.TabIndex = 76
        Me.LabelSecondUserPhone.Text = "电话："
        '
        'TextBoxSecondUserName
        '
        Me.TextBoxSecondUserName.Location = New System.Drawing.Point(590, 76)
        Me.TextBoxSecondUserName.Name = "TextBoxSecondUserName"
        Me.TextBoxSecondUserName.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxSecondUserName.TabIndex = 75
        '
        'LabelSecondUserName
        '
        Me.LabelSecondUserName.AutoSize = True
        Me.LabelSecondUserName.BackColor = System.Drawing.Color.Transparent
        Me.LabelSecondUserName.Location = New System.Drawing.Point(530, 79)
        Me.LabelSecondUserName.Name = "LabelSecondUserName"
        Me.LabelSecondUserName.Size = New System.Drawing.Size(65, 12)
        Me.LabelSecondUserName.TabIndex = 74
        Me.LabelSecondUserName.Text = "夜班司机："
        '
        'MaskedTextBoxFirstUserPhone
        '
        Me.MaskedTextBoxFirstUserPhone.Location = New System.Drawing.Point(590, 48)
        Me.MaskedTextBoxFirstUserPhone.Mask = "900000000000"
        Me.MaskedTextBoxFirstUserPhone.Name = "MaskedTextBoxFirstUserPhone"
        Me.MaskedTextBoxFirstUserPhone.Size = New System.Drawing.Size(100, 21)
        Me.MaskedTextBoxFirstUserPhone.TabIndex = 73
        '
        'LabelFirstUserPhone
        '
        Me.LabelFirstUserPhone.AutoSize = True
        Me.LabelFirstUserPhone.BackColor = System.Drawing.Color.Transparent
        Me.LabelFirstUserPhone.Location = New System.Drawing.Point(530, 51)
        Me.LabelFirstUserPhone.Name = "LabelFirstUserPhone"
        Me.LabelFirstUserPhone.Size = New System.Drawing.Size(41, 12)
        Me.LabelFirstUserPhone.TabIndex = 72
        Me.LabelFirstUserPhone.Text = "电话："
        '
        'TextBoxFirstUserName
        '
        Me.TextBoxFirstUserName.Location = New System.Drawing.Point(590, 18)
        Me.TextBoxFirstUserName.Name = "TextBoxFirstUserName"
        Me.TextBoxFirstUserName.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxFirstUserName.TabIndex = 71
        '
        'LabelFirstUsername
        '
        Me.LabelFirstUsername.AutoSize = True
        Me.LabelFirstUsername.BackColor = System.Drawing.Color.Transparent
        Me.LabelFirstUsername.Location = New System.Drawing.Point(530, 23)
        Me.LabelFirstUsername.Name = "LabelFirstUsername"
        Me.LabelFirstUsername.Size = New System.Drawing.Size(65, 12)
        Me.LabelFirstUsername.TabIndex = 70
        Me.LabelFirstUsername.Text = "白班司机："
        '
        'ComboBoxSex
        '
        Me.ComboBoxSex.FormattingEnabled = True
        Me.ComboBoxSex.Location = New System.Drawing.Point(427, 101)
        Me.ComboBoxSex.Name = "ComboBoxSex"
        Me.ComboBoxSex.Size = New System.Drawing.Size(101, 20)
        Me.ComboBoxSex.TabIndex = 69
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(365, 105)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 68
        Me.Label1.Text = "性别："
        '
        'txtFaDongJiHao
        '
        Me.txtFaDongJiHao.Location = New System.Drawing.Point(248, 74)
        Me.txtFaDongJiHao.Name = "txtFaDongJiHao"
        Me.txtFaDongJiHao.Size = New System.Drawing.Size(100, 21)
        Me.txtFaDongJiHao.TabIndex = 67
        '
        'ComboBoxCarModel
        '
        Me.ComboBoxCarModel.FormattingEnabled = True
        Me.ComboBoxCarModel.Location = New System.Drawing.Point(248, 102)
        Me.ComboBoxCarModel.Name = "ComboBoxCarModel"
        Me.ComboBoxCarModel.Size = New System.Drawing.Size(100, 20)
        Me.ComboBoxCarModel.TabIndex = 66
        '
        'ButtonDistanceTips
        '
        Me.ButtonDistanceTips.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDistanceTips.BackColor = System.Drawing.Color.Transparent
        Me.ButtonDistanceTips.BackgroundImage = CType(resources.GetObject("ButtonDistanceTips.BackgroundImage"), System.Drawing.Image)
        Me.ButtonDistanceTips.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonDistanceTips.FlatAppearance.BorderSize = 0
        Me.ButtonDistanceTips.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonDistanceTips.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonDistanceTips.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDistanceTips.ForeColor = System.Drawing.Color.Black
        Me.ButtonDistanceTips.Location = New System.Drawing.Point(383, 168)
        Me.ButtonDistanceTips.Name = "ButtonDistanceTips"
        Me.ButtonDistanceTips.Size = New System.Drawing.Size(68, 24)
        Me.ButtonDistanceTips.TabIndex = 65
        Me.ButtonDistanceTips.Text = "车辆保养"
        Me.ButtonDistanceTips.UseVisualStyleBackColor = False
        '
        'lblVehicleNO
        '
        Me.lblVehicleNO.AutoSize = True
        Me.lblVehicleNO.BackColor = System.Drawing.Color.Transparent
        Me.lblVehicleNO.ForeColor = System.Drawing.Color.Red
        Me.lblVehicleNO.Location = New System.Drawing.Point(2, 51)
        Me.lblVehicleNO.Name = "lblVehicleNO"
        Me.lblVehicleNO.Size = New System.Drawing.Size(53, 12)
        Me.lblVehicleNO.TabIndex = 16
        Me.lblVehicleNO.Text = "车牌号："
        '
        'TextBoxVsn
        '
        Me.TextBoxVsn.Location = New System.Drawing.Point(761, 151)
        Me.TextBoxVsn.Name = "TextBoxVsn"
        Me.TextBoxVsn.Size = New System.Drawing.Size(23, 21)
        Me.TextBoxVsn.TabIndex = 64
        Me.TextBoxVsn.Visible = False
        '
        'lblTerminalID
        '
        Me.lblTerminalID.AutoSize = True
        Me.lblTerminalID.BackColor = System.Drawing.Color.Transparent
        Me.lblTerminalID.ForeColor = System.Drawing.Color.Red
        Me.lblTerminalID.Location = New System.Drawing.Point(2, 23)
        Me.lblTerminalID.Name = "lblTerminalID"
        Me.lblTerminalID.Size = New System.Drawing.Size(53, 12)
        Me.lblTerminalID.TabIndex = 15
        Me.lblTerminalID.Text = "终端号："
        '
        'ButtonShowOilOmSet
        '
        Me.ButtonShowOilOmSet.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonShowOilOmSet.BackColor = System.Drawing.Color.Transparent
        Me.ButtonShowOilOmSet.BackgroundImage = CType(resources.GetObject("ButtonShowOilOmSet.BackgroundImage"), System.Drawing.Image)
        Me.ButtonShowOilOmSet.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonShowOilOmSet.FlatAppearance.BorderSize = 0
        Me.ButtonShowOilOmSet.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonShowOilOmSet.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonShowOilOmSet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonShowOilOmSet.ForeColor = System.Drawing.Color.Black
        Me.ButtonShowOilOmSet.Location = New System.Drawing.Point(457, 168)
        Me.ButtonShowOilOmSet.Name = "ButtonShowOilOmSet"
        Me.ButtonShowOilOmSet.Size = New System.Drawing.Size(68, 24)
        Me.ButtonShowOilOmSet.TabIndex = 58
        Me.ButtonShowOilOmSet.Text = "刻度设置"
        Me.ButtonShowOilOmSet.UseVisualStyleBackColor = False
        '
        'ComboBoxCarColor
        '
        Me.ComboBoxCarColor.FormattingEnabled = True
        Me.ComboBoxCarColor.Items.AddRange(New Object() {"黑色", "白色", "黄色", "红色", "银色", "蓝色", "绿色", "紫色", "灰色"})
        Me.ComboBoxCarColor.Location = New System.Drawing.Point(248, 130)
        Me.ComboBoxCarColor.Name = "ComboBoxCarColor"
        Me.ComboBoxCarColor.Size = New System.Drawing.Size(100, 20)
        Me.ComboBoxCarColor.TabIndex = 63
        '
        'txtQueryPWD
        '
        Me.txtQueryPWD.AllowPromptAsInput = False
        Me.txtQueryPWD.BeepOnError = True
        Me.txtQueryPWD.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtQueryPWD.Location = New System.Drawing.Point(760, 102)
        Me.txtQueryPWD.Mask = "AAAAAA"
        Me.txtQueryPWD.Name = "txtQueryPWD"
        Me.txtQueryPWD.Size = New System.Drawing.Size(49, 21)
        Me.txtQueryPWD.TabIndex = 50
        Me.ToolTipMain.SetToolTip(Me.txtQueryPWD, "必须为六位")
        '
        'txtOwnerID
        '
        Me.txtOwnerID.AllowPromptAsInput = False
        Me.txtOwnerID.Location = New System.Drawing.Point(427, 132)
        Me.txtOwnerID.Mask = "00000000000000000A"
        Me.txtOwnerID.Name = "txtOwnerID"
        Me.txtOwnerID.Size = New System.Drawing.Size(100, 21)
        Me.txtOwnerID.TabIndex = 53
        '
        'txtFullCostOil
        '
        Me.txtFullCostOil.AllowPromptAsInput = False
        Me.txtFullCostOil.BeepOnError = True
        Me.txtFullCostOil.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtFullCostOil.Location = New System.Drawing.Point(760, 74)
        Me.txtFullCostOil.Name = "txtFullCostOil"
        Me.txtFullCostOil.Size = New System.Drawing.Size(49, 21)
        Me.txtFullCostOil.TabIndex = 49
        Me.ToolTipMain.SetToolTip(Me.txtFullCostOil, "不能为空")
        '
        'txtServerCharge
        '
        Me.txtServerCharge.AllowPromptAsInput = False
        Me.txtServerCharge.BeepOnError = True
        Me.txtServerCharge.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtServerCharge.Location = New System.Drawing.Point(66, 180)
        Me.txtServerCharge.Name = "txtServerCharge"
        Me.txtServerCharge.Size = New System.Drawing.Size(100, 21)
        Me.txtServerCharge.TabIndex = 56
        Me.ToolTipMain.SetToolTip(Me.txtServerCharge, "不能为空")
        '
        'txtHalfCostOil
        '
        Me.txtHalfCostOil.AllowPromptAsInput = False
        Me.txtHalfCostOil.BeepOnError = True
        Me.txtHalfCostOil.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtHalfCostOil.Location = New System.Drawing.Point(760, 46)
        Me.txtHalfCostOil.Name = "txtHalfCostOil"
        Me.txtHalfCostOil.Size = New System.Drawing.Size(49, 21)
        Me.txtHalfCostOil.TabIndex = 48
        Me.ToolTipMain.SetToolTip(Me.txtHalfCostOil, "不能为空")
        '
        'txtEmptyCostOil
        '
        Me.txtEmptyCostOil.AllowPromptAsInput = False
        Me.txtEmptyCostOil.BeepOnError = True
        Me.txtEmptyCostOil.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtEmptyCostOil.Location = New System.Drawing.Point(760, 18)
        Me.txtEmptyCostOil.Name = "txtEmptyCostOil"
        Me.txtEmptyCostOil.Size = New System.Drawing.Size(49, 21)
        Me.txtEmptyCostOil.TabIndex = 47
        Me.ToolTipMain.SetToolTip(Me.txtEmptyCostOil, "不能为空")
        '
        'lblGongSi
        '
        Me.lblGongSi.AutoSize = True
        Me.lblGongSi.BackColor = System.Drawing.Color.Transparent
        Me.lblGongSi.Location = New System.Drawing.Point(2, 135)
        Me.lblGongSi.Name = "lblGongSi"
        Me.lblGongSi.Size = New System.Drawing.Size(65, 12)
        Me.lblGongSi.TabIndex = 18
        Me.lblGongSi.Text = "归属公司："
        '
        'CheckBoxVehicleEnableState
        '
        Me.CheckBoxVehicleEnableState.AutoSize = True
        Me.CheckBoxVehicleEnableState.Location = New System.Drawing.Point(760, 130)
        Me.CheckBoxVehicleEnableState.Name = "CheckBoxVehicleEnableState"
        Me.CheckBoxVehicleEnableState.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxVehicleEnableState.TabIndex = 43
        Me.CheckBoxVehicleEnableState.Visible = False
        '
        'txtOwnerMobileTelephone
        '
        Me.txtOwnerMobileTelephone.AllowPromptAsInput = False
        Me.txtOwnerMobileTelephone.Location = New System.Drawing.Point(428, 74)
        Me.txtOwnerMobileTelephone.Mask = "900000000000"
        Me.txtOwnerMobileTelephone.Name = "txtOwnerMobileTelephone"
        Me.txtOwnerMobileTelephone.Size = New System.Drawing.Size(100, 21)
        Me.txtOwnerMobileTelephone.TabIndex = 51
        '
        'lblHalfCostOil
        '
        Me.lblHalfCostOil.AutoSize = True
        Me.lblHalfCostOil.BackColor = System.Drawing.Color.Transparent
        Me.lblHalfCostOil.ForeColor = System.Drawing.Color.Black
        Me.lblHalfCostOil.Location = New System.Drawing.Point(690, 51)
        Me.lblHalfCostOil.Name = "lblHalfCostOil"
        Me.lblHalfCostOil.Size = New System.Drawing.Size(77, 12)
        Me.lblHalfCostOil.TabIndex = 8
        Me.lblHalfCostOil.Text = "吨（座）位："
        '
        'LabelCarColor
        '
        Me.LabelCarColor.AutoSize = True
        Me.LabelCarColor.BackColor = System.Drawing.Color.Transparent
        Me.LabelCarColor.Location = New System.Drawing.Point(184, 135)
        Me.LabelCarColor.Name = "LabelCarColor"
        Me.LabelCarColor.Size = New System.Drawing.Size(65, 12)
        Me.LabelCarColor.TabIndex = 62
        Me.LabelCarColor.Text = "汽车颜色："
        '
        'lblVehicleEnableState
        '
        Me.lblVehicleEnableState.AutoSize = True
        Me.lblVehicleEnableState.BackColor = System.Drawing.Color.Transparent
        Me.lblVehicleEnableState.ForeColor = System.Drawing.Color.Red
        Me.lblVehicleEnableState.Location = New System.Drawing.Point(690, 135)
        Me.lblVehicleEnableState.Name = "lblVehicleEnableState"
        Me.lblVehicleEnableState.Size = New System.Drawing.Size(65, 12)
        Me.lblVehicleEnableState.TabIndex = 2
        Me.lblVehicleEnableState.Text = "可用状态："
        Me.lblVehicleEnableState.Visible = False
        '
        'lblVehicleType
        '
        Me.lblVehicleType.AutoSize = True
        Me.lblVehicleType.BackColor = System.Drawing.Color.Transparent
        Me.lblVehicleType.ForeColor = System.Drawing.Color.Black
        Me.lblVehicleType.Location = New System.Drawing.Point(184, 23)
        Me.lblVehicleType.Name = "lblVehicleType"
        Me.lblVehicleType.Size = New System.Drawing.Size(65, 12)
        Me.lblVehicleType.TabIndex = 19
        Me.lblVehicleType.Text = "车辆类型："
        '
        'lblEmptyCostOil
        '
        Me.lblEmptyCostOil.AutoSize = True
        Me.lblEmptyCostOil.BackColor = System.Drawing.Color.Transparent
        Me.lblEmptyCostOil.ForeColor = System.Drawing.Color.Black
        Me.lblEmptyCostOil.Location = New System.Drawing.Point(690, 23)
        Me.lblEmptyCostOil.Name = "lblEmptyCostOil"
        Me.lblEmptyCostOil.Size = New System.Drawing.Size(65, 12)
        Me.lblEmptyCostOil.TabIndex = 4
        Me.lblEmptyCostOil.Text = "理论耗油："
        '
        'lblFullCostOil
        '
        Me.lblFullCostOil.AutoSize = True
        Me.lblFullCostOil.BackColor = System.Drawing.Color.Transparent
        Me.lblFullCostOil.ForeColor = System.Drawing.Color.Black
        Me.lblFullCostOil.Location = New System.Drawing.Point(690, 79)
        Me.lblFullCostOil.Name = "lblFullCostOil"
        Me.lblFullCostOil.Size = New System.Drawing.Size(65, 12)
        Me.lblFullCostOil.TabIndex = 21
        Me.lblFullCostOil.Text = "油箱大小："
        '
        'lblQueryPWD
        '
        Me.lblQueryPWD.AutoSize = True
        Me.lblQueryPWD.BackColor = System.Drawing.Color.Transparent
        Me.lblQueryPWD.ForeColor = System.Drawing.Color.Red
        Me.lblQueryPWD.Location = New System.Drawing.Point(690, 107)
        Me.lblQueryPWD.Name = "lblQueryPWD"
        Me.lblQueryPWD.Size = New System.Drawing.Size(65, 12)
        Me.lblQueryPWD.TabIndex = 20
        Me.lblQueryPWD.Text = "查询密码："
        '
        'lblSimNO
        '
        Me.lblSimNO.AutoSize = True
        Me.lblSimNO.BackColor = System.Drawing.Color.Transparent
        Me.lblSimNO.ForeColor = System.Drawing.Color.Red
        Me.lblSimNO.Location = New System.Drawing.Point(2, 79)
        Me.lblSimNO.Name = "lblSimNO"
        Me.lblSimNO.Size = New System.Drawing.Size(59, 12)
        Me.lblSimNO.TabIndex = 3
        Me.lblSimNO.Text = "SIM卡号："
        '
        'LabelCarModel
        '
        Me.LabelCarModel.AutoSize = True
        Me.LabelCarModel.BackColor = System.Drawing.Color.Transparent
        Me.LabelCarModel.Location = New System.Drawing.Point(184, 107)
        Me.LabelCarModel.Name = "LabelCarModel"
        Me.LabelCarModel.Size = New System.Drawing.Size(65, 12)
        Me.LabelCarModel.TabIndex = 60
        Me.LabelCarModel.Text = "汽车型号："
        '
        'lblCheJiaHao
        '
        Me.lblCheJiaHao.AutoSize = True
        Me.lblCheJiaHao.BackColor = System.Drawing.Color.Transparent
        Me.lblCheJiaHao.Location = New System.Drawing.Point(184, 51)
        Me.lblCheJiaHao.Name = "lblCheJiaHao"
        Me.lblCheJiaHao.Size = New System.Drawing.Size(53, 12)
        Me.lblCheJiaHao.TabIndex = 10
        Me.lblCheJiaHao.Text = "营运线路"
        '
        'txtOwnerAddress
        '
        Me.txtOwnerAddress.Location = New System.Drawing.Point(428, 46)
        Me.txtOwnerAddress.Name = "txtOwnerAddress"
        Me.txtOwnerAddress.Size = New System.Drawing.Size(100, 21)
        Me.txtOwnerAddress.TabIndex = 32
        '
        'CheckBoxHasBaoXian
        '
        Me.CheckBoxHasBaoXian.AutoSize = True
        Me.CheckBoxHasBaoXian.Location = New System.Drawing.Point(2, 158)
        Me.CheckBoxHasBaoXian.Name = "CheckBoxHasBaoXian"
        Me.CheckBoxHasBaoXian.Size = New System.Drawing.Size(78, 16)
        Me.CheckBoxHasBaoXian.TabIndex = 59
        Me.CheckBoxHasBaoXian.Text = "保险：   "
        '
        'txtOwner
        '
        Me.txtOwner.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtOwner.Location = New System.Drawing.Point(428, 18)
        Me.txtOwner.Name = "txtOwner"
        Me.txtOwner.Size = New System.Drawing.Size(100, 21)
        Me.txtOwner.TabIndex = 33
        '
        'lblFaDongJiHao
        '
        Me.lblFaDongJiHao.AutoSize = True
        Me.lblFaDongJiHao.BackColor = System.Drawing.Color.Transparent
        Me.lblFaDongJiHao.Location = New System.Drawing.Point(166, 79)
        Me.lblFaDongJiHao.Name = "lblFaDongJiHao"
        Me.lblFaDongJiHao.Size = New System.Drawing.Size(77, 12)
        Me.lblFaDongJiHao.TabIndex = 9
        Me.lblFaDongJiHao.Text = "道路运输证号"
        '
        'DateTimePickerEndServerTime
        '
        Me.DateTimePickerEndServerTime.Enabled = False
        Me.DateTimePickerEndServerTime.Location = New System.Drawing.Point(248, 155)
        Me.DateTimePickerEndServerTime.Name = "DateTimePickerEndServerTime"
        Me.DateTimePickerEndServerTime.Size = New System.Drawing.Size(111, 21)
        Me.DateTimePickerEndServerTime.TabIndex = 42
        '
        'lblOwnerMobileTelephone
        '
        Me.lblOwnerMobileTelephone.AutoSize = True
        Me.lblOwnerMobileTelephone.BackColor = System.Drawing.Color.Transparent
        Me.lblOwnerMobileTelephone.Location = New System.Drawing.Point(365, 79)
        Me.lblOwnerMobileTelephone.Name = "lblOwnerMobileTelephone"
        Me.lblOwnerMobileTelephone.Size = New System.Drawing.Size(41, 12)
        Me.lblOwnerMobileTelephone.TabIndex = 11
        Me.lblOwnerMobileTelephone.Text = "电话："
        '
        'txtTerminalID
        '
        Me.txtTerminalID.Enabled = False
        Me.txtTerminalID.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtTerminalID.Location = New System.Drawing.Point(66, 18)
        Me.txtTerminalID.MaxLength = 20
        Me.txtTerminalID.Name = "txtTerminalID"
        Me.txtTerminalID.Size = New System.Drawing.Size(100, 21)
        Me.txtTerminalID.TabIndex = 35
        Me.ToolTipMain.SetToolTip(Me.txtTerminalID, "最小五位，最大十五位")
        '
        'DateTimePickerRegisterTime
        '
        Me.DateTimePickerRegisterTime.Enabled = False
        Me.DateTimePickerRegisterTime.Location = New System.Drawing.Point(248, 185)
        Me.DateTimePickerRegisterTime.Name = "DateTimePickerRegisterTime"
        Me.DateTimePickerRegisterTime.Size = New System.Drawing.Size(111, 21)
        Me.DateTimePickerRegisterTime.TabIndex = 42
        '
        'lblOwnerID
        '
        Me.lblOwnerID.AutoSize = True
        Me.lblOwnerID.BackColor = System.Drawing.Color.Transparent
        Me.lblOwnerID.Location = New System.Drawing.Point(365, 135)
        Me.lblOwnerID.Name = "lblOwnerID"
        Me.lblOwnerID.Size = New System.Drawing.Size(65, 12)
        Me.lblOwnerID.TabIndex = 5
        Me.lblOwnerID.Text = "身份证号："
        '
        'lblOwnerAddress
        '
        Me.lblOwnerAddress.AutoSize = True
        Me.lblOwnerAddress.BackColor = System.Drawing.Color.Transparent
        Me.lblOwnerAddress.Location = New System.Drawing.Point(365, 51)
        Me.lblOwnerAddress.Name = "lblOwnerAddress"
        Me.lblOwnerAddress.Size = New System.Drawing.Size(41, 12)
        Me.lblOwnerAddress.TabIndex = 12
        Me.lblOwnerAddress.Text = "地址："
        '
        'txtGongSi
        '
        Me.txtGongSi.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtGongSi.Location = New System.Drawing.Point(66, 130)
        Me.txtGongSi.Name = "txtGongSi"
        Me.txtGongSi.Size = New System.Drawing.Size(100, 21)
        Me.txtGongSi.TabIndex = 38
        '
        'txtCheJiaHao
        '
        Me.txtCheJiaHao.Location = New System.Drawing.Point(248, 46)
        Me.txtCheJiaHao.Name = "txtCheJiaHao"
        Me.txtCheJiaHao.Size = New System.Drawing.Size(100, 21)
        Me.txtCheJiaHao.TabIndex = 30
        '
        'txtSimNO
        '
        Me.txtSimNO.AllowPromptAsInput = False
        Me.txtSimNO.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSimNO.Location = New System.Drawing.Point(66, 74)
        Me.txtSimNO.Mask = "0000000000000"
        Me.txtSimNO.Name = "txtSimNO"
        Me.txtSimNO.Size = New System.Drawing.Size(100, 21)
        Me.txtSimNO.TabIndex = 55
        Me.ToolTipMain.SetToolTip(Me.txtSimNO, "最小一位")
        '
        'lblServerCharge
        '
        Me.lblServerCharge.AutoSize = True
        Me.lblServerCharge.BackColor = System.Drawing.Color.Transparent
        Me.lblServerCharge.ForeColor = System.Drawing.Color.Black
        Me.lblServerCharge.Location = New System.Drawing.Point(2, 183)
        Me.lblServerCharge.Name = "lblServerCharge"
        Me.lblServerCharge.Size = New System.Drawing.Size(41, 12)
        Me.lblServerCharge.TabIndex = 7
        Me.lblServerCharge.Text = "收费："
        '
        'lblOwner
        '
        Me.lblOwner.AutoSize = True
        Me.lblOwner.BackColor = System.Drawing.Color.Transparent
        Me.lblOwner.Location = New System.Drawing.Point(365, 23)
        Me.lblOwner.Name = "lblOwner"
        Me.lblOwner.Size = New System.Drawing.Size(41, 12)
        Me.lblOwner.TabIndex = 13
        Me.lblOwner.Text = "车主："
        '
        'LabelGroupName
        '
        Me.LabelGroupName.AutoSize = True
        Me.LabelGroupName.BackColor = System.Drawing.Color.Transparent
        Me.LabelGroupName.ForeColor = System.Drawing.Color.Red
        Me.LabelGroupName.Location = New System.Drawing.Point(2, 107)
        Me.LabelGroupName.Name = "LabelGroupName"
        Me.LabelGroupName.Size = New System.Drawing.Size(35, 12)
        Me.LabelGroupName.TabIndex = 44
        Me.LabelGroupName.Text = "组名:"
        '
        'ComboBoxGroupName
        '
        Me.ComboBoxGroupName.FormattingEnabled = True
        Me.ComboBoxGroupName.Location = New System.Drawing.Point(66, 102)
        Me.ComboBoxGroupName.Name = "ComboBoxGroupName"
        Me.ComboBoxGroupName.Size = New System.Drawing.Size(100, 20)
        Me.ComboBoxGroupName.TabIndex = 45
        Me.ToolTipMain.SetToolTip(Me.ComboBoxGroupName, "不能为空")
        '
        'ComboBoxVehicleType
        '
        Me.ComboBoxVehicleType.FormattingEnabled = True
        Me.ComboBoxVehicleType.Items.AddRange(New Object() {"翻斗车", "飞机", "轿车", "警车", "救护车", "客车", "轮船", "摩托车", "男人", "女人", "通用车", "通用形状", "厢式货车", "营运车辆", "租赁汽车"})
        Me.ComboBoxVehicleType.Location = New System.Drawing.Point(248, 18)
        Me.ComboBoxVehicleType.Name = "ComboBoxVehicleType"
        Me.ComboBoxVehicleType.Size = New System.Drawing.Size(100, 20)
        Me.ComboBoxVehicleType.Sorted = True
        Me.ComboBoxVehicleType.TabIndex = 46
        Me.ToolTipMain.SetToolTip(Me.ComboBoxVehicleType, "不能为空")
        '
        'lblEndServerTime
        '
        Me.lblEndServerTime.AutoSize = True
        Me.lblEndServerTime.BackColor = System.Drawing.Color.Transparent
        Me.lblEndServerTime.Location = New System.Drawing.Point(184, 160)
        Me.lblEndServerTime.Name = "lblEndServerTime"
        Me.lblEndServerTime.Size = New System.Drawing.Size(65, 12)
        Me.lblEndServerTime.TabIndex = 6
        Me.lblEndServerTime.Text = "到期时间："
        '
        'lblRegisterTime
        '
        Me.lblRegisterTime.AutoSize = True
        Me.lblRegisterTime.BackColor = System.Drawing.Color.Transparent
        Me.lblRegisterTime.Location = New System.Drawing.Point(184, 189)
        Me.lblRegisterTime.Name = "lblRegisterTime"
        Me.lblRegisterTime.Size = New System.Drawing.Size(65, 12)
        Me.lblRegisterTime.TabIndex = 17
        Me.lblRegisterTime.Text = "注册时间："
        '
        'ComboBoxSearchVehicle
        '
        Me.ComboBoxSearchVehicle.FormattingEnabled = True
        Me.ComboBoxSearchVehicle.Location = New System.Drawing.Point(272, 11)
        Me.ComboBoxSearchVehicle.Name = "ComboBoxSearchVehicle"
        Me.ComboBoxSearchVehicle.Size = New System.Drawing.Size(95, 20)
        Me.ComboBoxSearchVehicle.TabIndex = 13
        '
        'ComboBoxGroup
        '
        Me.ComboBoxGroup.FormattingEnabled = True
        Me.ComboBoxGroup.Location = New System.Drawing.Point(30, 11)
        Me.ComboBoxGroup.Name = "ComboBoxGroup"
        Me.ComboBoxGroup.Size = New System.Drawing.Size(90, 20)
        Me.ComboBoxGroup.TabIndex = 12
        '
        'ButtonExportExcel
        '
        Me.ButtonExportExcel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonExportExcel.BackColor = System.Drawing.Color.Transparent
        Me.ButtonExportExcel.BackgroundImage = CType(resources.GetObject("ButtonExportExcel.BackgroundImage"), System.Drawing.Image)
        Me.ButtonExportExcel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonExportExcel.FlatAppearance.BorderSize = 0
        Me.ButtonExportExcel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonExportExcel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonExportExcel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonExportExcel.ForeColor = System.Drawing.Color.Black
        Me.ButtonExportExcel.Location = New System.Drawing.Point(732, 4)
        Me.ButtonExportExcel.Name = "ButtonExportExcel"
        Me.ButtonExportExcel.Size = New System.Drawing.Size(65, 32)
        Me.ButtonExportExcel.TabIndex = 11
        Me.ButtonExportExcel.Text = "导出EXCEL"
        Me.ButtonExportExcel.UseVisualStyleBackColor = False
        '
        'LabelRegGroupName
        '
        Me.LabelRegGroupName.AutoSize = True
        Me.LabelRegGroupName.BackColor = System.Drawing.Color.Transparent
        Me.LabelRegGroupName.Location = New System.Drawing.Point(2, 13)
        Me.LabelRegGroupName.Name = "LabelRegGroupName"
        Me.LabelRegGroupName.Size = New System.Drawing.Size(29, 12)
        Me.LabelRegGroupName.TabIndex = 9
        Me.LabelRegGroupName.Text = "分组"
        '
        'LabelVehicleName
        '
        Me.LabelVehicleName.AutoSize = True
        Me.LabelVehicleName.BackColor = System.Drawing.Color.Transparent
        Me.LabelVehicleName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelVehicleName.Location = New System.Drawing.Point(123, 13)
        Me.LabelVehicleName.Name = "LabelVehicleName"
        Me.LabelVehicleName.Size = New System.Drawing.Size(55, 14)
        Me.LabelVehicleName.TabIndex = 8
        Me.LabelVehicleName.Text = "车牌号："
        '
        'ComboBoxVehicle
        '
        Me.ComboBoxVehicle.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxVehicle.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxVehicle.FormattingEnabled = True
        Me.ComboBoxVehicle.Location = New System.Drawing.Point(180, 11)
        Me.ComboBoxVehicle.Name = "ComboBoxVehicle"
        Me.ComboBoxVehicle.Size = New System.Drawing.Size(90, 20)
        Me.ComboBoxVehicle.Sorted = True
        Me.ComboBoxVehicle.TabIndex = 6
        '
        'ButtonExport
        '
        Me.ButtonExport.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonExport.BackColor = System.Drawing.Color.Transparent
        Me.ButtonExport.BackgroundImage = CType(resources.GetObject("ButtonExport.BackgroundImage"), System.Drawing.Image)
        Me.ButtonExport.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonExport.FlatAppearance.BorderSize = 0
        Me.ButtonExport.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonExport.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonExport.ForeColor = System.Drawing.Color.Black
        Me.ButtonExport.Location = New System.Drawing.Point(672, 4)
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.Size = New System.Drawing.Size(60, 32)
        Me.ButtonExport.TabIndex = 5
        Me.ButtonExport.Text = "导出信息"
        Me.ButtonExport.UseVisualStyleBackColor = False
        '
        'ButtonPositionCurrentCar
        '
        Me.ButtonPositionCurrentCar.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonPositionCurrentCar.BackColor = System.Drawing.Color.Transparent
        Me.ButtonPositionCurrentCar.BackgroundImage = CType(resources.GetObject("ButtonPositionCurrentCar.BackgroundImage"), System.Drawing.Image)
        Me.ButtonPositionCurrentCar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonPositionCurrentCar.FlatAppearance.BorderSize = 0
        Me.ButtonPositionCurrentCar.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonPositionCurrentCar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonPositionCurrentCar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonPositionCurrentCar.ForeColor = System.Drawing.Color.Black
        Me.ButtonPositionCurrentCar.Location = New System.Drawing.Point(612, 4)
        Me.ButtonPositionCurrentCar.Name = "ButtonPositionCurrentCar"
        Me.ButtonPositionCurrentCar.Size = New System.Drawing.Size(60, 32)
        Me.ButtonPositionCurrentCar.TabIndex = 4
        Me.ButtonPositionCurrentCar.Text = "定位此车"
        Me.ButtonPositionCurrentCar.UseVisualStyleBackColor = False
        '
        'CheckBoxDeleteFromDB
        '
        Me.CheckBoxDeleteFromDB.AutoSize = True
        Me.CheckBoxDeleteFromDB.Location = New System.Drawing.Point(542, 14)
        Me.CheckBoxDeleteFromDB.Name = "CheckBoxDeleteFromDB"
        Me.CheckBoxDeleteFromDB.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxDeleteFromDB.TabIndex = 3
        Me.CheckBoxDeleteFromDB.Text = "彻底删除"
        '
        'btnRegNew
        '
        Me.btnRegNew.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnRegNew.BackColor = System.Drawing.Color.Transparent
        Me.btnRegNew.BackgroundImage = CType(resources.GetObject("btnRegNew.BackgroundImage"), System.Drawing.Image)
        Me.btnRegNew.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnRegNew.FlatAppearance.BorderSize = 0
        Me.btnRegNew.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnRegNew.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnRegNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRegNew.ForeColor = System.Drawing.Color.Black
        Me.btnRegNew.Location = New System.Drawing.Point(364, 4)
        Me.btnRegNew.Name = "btnRegNew"
        Me.btnRegNew.Size = New System.Drawing.Size(60, 32)
        Me.btnRegNew.TabIndex = 2
        Me.btnRegNew.Text = "添加"
        Me.btnRegNew.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnDelete.BackColor = System.Drawing.Color.Transparent
        Me.btnDelete.BackgroundImage = CType(resources.GetObject("btnDelete.BackgroundImage"), System.Drawing.Image)
        Me.btnDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnDelete.FlatAppearance.BorderSize = 0
        Me.btnDelete.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnDelete.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.ForeColor = System.Drawing.Color.Black
        Me.btnDelete.Location = New System.Drawing.Point(482, 4)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(60, 32)
        Me.btnDelete.TabIndex = 1
        Me.btnDelete.Text = "删除"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnModify
        '
        Me.btnModify.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnModify.BackColor = System.Drawing.Color.Transparent
        Me.btnModify.BackgroundImage = CType(resources.GetObject("btnModify.BackgroundImage"), System.Drawing.Image)
        Me.btnModify.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnModify.FlatAppearance.BorderSize = 0
        Me.btnModify.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnModify.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnModify.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnModify.ForeColor = System.Drawing.Color.Black
        Me.btnModify.Location = New System.Drawing.Point(424, 4)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(60, 32)
        Me.btnModify.TabIndex = 0
        Me.btnModify.Text = "修改"
        Me.btnModify.UseVisualStyleBackColor = False
        '
        'DataGridViewList
        '
        Me.DataGridViewList.AllowUserToAddRows = False
        Me.DataGridViewList.AllowUserToDeleteRows = False
        Me.DataGridViewList.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.DataGridViewList.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColGroupName, Me.ColumnVsn, Me.colVehicleName, Me.ColumnTerminalID, Me.colGongSi, Me.colSimNO, Me.colVehicleType, Me.colCheJiaHao, Me.ColumnCarModel, Me.ColumnCarColor, Me.colOwner, Me.colOwnerAddress, Me.colOwnerMobileTelephone, Me.ColumnSex, Me.ColumnFirstUsername, Me.ColumnFirstUserPhone, Me.ColumnSecondUsername, Me.ColumnSecondUserPhone, Me.ColumnEmail, Me.ColumnYZBM, Me.ColOwnerId, Me.ColFaDongJiHao, Me.COLRegisterTime, Me.colEndServerTime, Me.colServerCharge, Me.colQueryPWD, Me.colEmptyCostOil, Me.colHalfCostOil, Me.colFullCostOil, Me.colVehicleEnableState, Me.ColumnBaoXian, Me.ColumnMemoInfo, Me.ColumnValideDate})
        Me.DataGridViewList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridViewList.EnableHeadersVisualStyles = False
        Me.DataGridViewList.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewList.Location = New System.Drawing.Point(3, 283)
        Me.DataGridViewList.MultiSelect = False
        Me.DataGridViewList.Name = "DataGridViewList"
        Me.DataGridViewList.RowHeadersWidth = 60
        Me.DataGridViewList.RowTemplate.Height = 23
        Me.DataGridViewList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewList.Size = New System.Drawing.Size(812, 171)
        Me.DataGridViewList.TabIndex = 0
        '
        'ColGroupName
        '
        Me.ColGroupName.HeaderText = "分组名称"
        Me.ColGroupName.Name = "ColGroupName"
        '
        'ColumnVsn
        '
        Me.ColumnVsn.HeaderText = "vsn"
        Me.ColumnVsn.Name = "ColumnVsn"
        Me.ColumnVsn.Visible = False
        '
        'colVehicleName
        '
        Me.colVehicleName.HeaderText = "车牌号"
        Me.colVehicleName.Name = "colVehicleName"
        '
        'ColumnTerminalID
        '
        Me.ColumnTerminalID.HeaderText = "终端号"
        Me.ColumnTerminalID.Name = "ColumnTerminalID"
        '
        'colGongSi
        '
        Me.colGongSi.HeaderText = "归属公司"
        Me.colGongSi.Name = "colGongSi"
        '
        'colSimNO
        '
        Me.colSimNO.HeaderText = "SIM卡号"
        Me.colSimNO.Name = "colSimNO"
        '
        'colVehicleType
        '
        Me.colVehicleType.HeaderText = "车辆类型"
        Me.colVehicleType.Name = "colVehicleType"
        '
        'colCheJiaHao
        '
        Me.colCheJiaHao.HeaderText = "车架号"
        Me.colCheJiaHao.Name = "colCheJiaHao"
        '
        'ColumnCarModel
        '
        Me.ColumnCarModel.HeaderText = "汽车型号"
        Me.ColumnCarModel.Name = "ColumnCarModel"
        '
        'ColumnCarColor
        '
        Me.ColumnCarColor.HeaderText = "汽车颜色"
        Me.ColumnCarColor.Name = "ColumnCarColor"
        '
        'colOwner
        '
        Me.colOwner.HeaderText = "车主"
        Me.colOwner.Name = "colOwner"
        '
        'colOwnerAddress
        '
        Me.colOwnerAddress.HeaderText = "地址"
        Me.colOwnerAddress.Name = "colOwnerAddress"
        '
        'colOwnerMobileTelephone
        '
        Me.colOwnerMobileTelephone.HeaderText = "电话"
        Me.colOwnerMobileTelephone.Name = "colOwnerMobileTelephone"
        '
        'ColumnSex
        '
        Me.ColumnSex.HeaderText = "性别"
        Me.ColumnSex.Name = "ColumnSex"
        Me.ColumnSex.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnSex.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnFirstUsername
        '
        Me.ColumnFirstUsername.HeaderText = "司机"
        Me.ColumnFirstUsername.Name = "ColumnFirstUsername"
        Me.ColumnFirstUsername.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnFirstUsername.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnFirstUserPhone
        '
        Me.ColumnFirstUserPhone.HeaderText = "司机电话"
        Me.ColumnFirstUserPhone.Name = "ColumnFirstUserPhone"
        Me.ColumnFirstUserPhone.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnFirstUserPhone.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnSecondUsername
        '
        Me.ColumnSecondUsername.HeaderText = "联系人"
        Me.ColumnSecondUsername.Name = "ColumnSecondUsername"
        Me.ColumnSecondUsername.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnSecondUsername.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnSecondUserPhone
        '
        Me.ColumnSecondUserPhone.HeaderText = "联系人电话"
        Me.ColumnSecondUserPhone.Name = "ColumnSecondUserPhone"
        Me.ColumnSecondUserPhone.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnSecondUserPhone.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnEmail
        '
        Me.ColumnEmail.HeaderText = "Email"
        Me.ColumnEmail.Name = "ColumnEmail"
        Me.ColumnEmail.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnEmail.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnYZBM
        '
        Me.ColumnYZBM.HeaderText = "邮政编码"
        Me.ColumnYZBM.Name = "ColumnYZBM"
        Me.ColumnYZBM.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnYZBM.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColOwnerId
        '
        Me.ColOwnerId.HeaderText = "身份证号"
        Me.ColOwnerId.Name = "ColOwnerId"
        '
        'ColFaDongJiHao
        '
        Me.ColFaDongJiHao.HeaderText = "发动机号"
        Me.ColFaDongJiHao.Name = "ColFaDongJiHao"
        '
        'COLRegisterTime
        '
        Me.COLRegisterTime.HeaderText = "注册时间"
        Me.COLRegisterTime.Name = "COLRegisterTime"
        '
        'colEndServerTime
        '
        Me.colEndServerTime.HeaderText = "服务到期时间"
        Me.colEndServerTime.Name = "colEndServerTime"
        '
        'colServerCharge
        '
        Me.colServerCharge.HeaderText = "收费"
        Me.colServerCharge.Name = "colServerCharge"
        '
        'colQueryPWD
        '
        Me.colQueryPWD.HeaderText = "查询密码"
        Me.colQueryPWD.Name = "colQueryPWD"
        '
        'colEmptyCostOil
        '
        Me.colEmptyCostOil.HeaderText = "空载耗油"
        Me.colEmptyCostOil.Name = "colEmptyCostOil"
        '
        'colHalfCostOil
        '
        Me.colHalfCostOil.HeaderText = "半载耗油"
        Me.colHalfCostOil.Name = "colHalfCostOil"
        '
        'colFullCostOil
        '
        Me.colFullCostOil.HeaderText = "油箱大小"
        Me.colFullCostOil.Name = "colFullCostOil"
        '
        'colVehicleEnableState
        '
        Me.colVehicleEnableState.HeaderText = "可用状态"
        Me.colVehicleEnableState.Name = "colVehicleEnableState"
        Me.colVehicleEnableState.Visible = False
        '
        'ColumnBaoXian
        '
        Me.ColumnBaoXian.HeaderText = "保险"
        Me.ColumnBaoXian.Name = "ColumnBaoXian"
        Me.ColumnBaoXian.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnBaoXian.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'ColumnMemoInfo
        '
        Me.ColumnMemoInfo.HeaderText = "备注"
        Me.ColumnMemoInfo.Name = "ColumnMemoInfo"
        '
        'ColumnValideDate
        '
        Me.ColumnValideDate.HeaderText = "有效日期"
        Me.ColumnValideDate.Name = "ColumnValideDate"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.DataGridViewList, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBoxVehicleInfo, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 240.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(818, 457)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBox1.Controls.Add(Me.ButtonExportExcel)
        Me.GroupBox1.Controls.Add(Me.ComboBoxSearchVehicle)
        Me.GroupBox1.Controls.Add(Me.LabelVehicleName)
        Me.GroupBox1.Controls.Add(Me.ComboBoxGroup)
        Me.GroupBox1.Controls.Add(Me.btnModify)
        Me.GroupBox1.Controls.Add(Me.btnDelete)
        Me.GroupBox1.Controls.Add(Me.LabelRegGroupName)
        Me.GroupBox1.Controls.Add(Me.btnRegNew)
        Me.GroupBox1.Controls.Add(Me.CheckBoxDeleteFromDB)
        Me.GroupBox1.Controls.Add(Me.ComboBoxVehicle)
        Me.GroupBox1.Controls.Add(Me.ButtonPositionCurrentCar)
        Me.GroupBox1.Controls.Add(Me.ButtonExport)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(2, 242)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(814, 36)
        Me.GroupBox1.TabIndex = 66
        Me.GroupBox1.TabStop = False
        '
        'FrmRegVehicle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(818, 457)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = My.Resources.Resources.gpsico
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRegVehicle"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "车辆注册管理 "
        Me.GroupBoxVehicleInfo.ResumeLayout(False)
        Me.GroupBoxVehicleInfo.PerformLayout()
        CType(Me.DataGridViewList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
