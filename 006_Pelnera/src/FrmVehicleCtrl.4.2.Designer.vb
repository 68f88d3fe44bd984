Partial Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

    'NOTE: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVehicleCtrl))
        Me.GroupBoxTransMode.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxTransMode.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxTransMode.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxTransMode.Name = "GroupBoxTransMode"
        Me.GroupBoxTransMode.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxTransMode.Size = New System.Drawing.Size(468, 102)
        Me.GroupBoxTransMode.TabIndex = 1
        Me.GroupBoxTransMode.TabStop = False
        Me.GroupBoxTransMode.Text = "模式选择"
        '
        'LabelTransMode
        '
        Me.LabelTransMode.AutoSize = True
        Me.LabelTransMode.BackColor = System.Drawing.Color.Transparent
        Me.LabelTransMode.Location = New System.Drawing.Point(38, 40)
        Me.LabelTransMode.Name = "LabelTransMode"
        Me.LabelTransMode.Size = New System.Drawing.Size(65, 12)
        Me.LabelTransMode.TabIndex = 6
        Me.LabelTransMode.Text = "传输模式："
        '
        'ComboBoxTransMode
        '
        Me.ComboBoxTransMode.FormattingEnabled = True
        Me.ComboBoxTransMode.Items.AddRange(New Object() {"一", "二", "三", "四"})
        Me.ComboBoxTransMode.Location = New System.Drawing.Point(109, 37)
        Me.ComboBoxTransMode.Name = "ComboBoxTransMode"
        Me.ComboBoxTransMode.Size = New System.Drawing.Size(84, 20)
        Me.ComboBoxTransMode.TabIndex = 5
        '
        'LabelDevModel
        '
        Me.LabelDevModel.AutoSize = True
        Me.LabelDevModel.BackColor = System.Drawing.Color.Transparent
        Me.LabelDevModel.Location = New System.Drawing.Point(213, 40)
        Me.LabelDevModel.Name = "LabelDevModel"
        Me.LabelDevModel.Size = New System.Drawing.Size(59, 12)
        Me.LabelDevModel.TabIndex = 4
        Me.LabelDevModel.Text = "设备型号:"
        '
        'NumericUpDownModeSelect
        '
        Me.NumericUpDownModeSelect.Location = New System.Drawing.Point(276, 35)
        Me.NumericUpDownModeSelect.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDownModeSelect.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownModeSelect.Name = "NumericUpDownModeSelect"
        Me.NumericUpDownModeSelect.Size = New System.Drawing.Size(47, 21)
        Me.NumericUpDownModeSelect.TabIndex = 3
        Me.NumericUpDownModeSelect.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ClassMyTabPageDistance
        '
        Me.ClassMyTabPageDistance.Controls.Add(Me.GroupBoxDis)
        Me.ClassMyTabPageDistance.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageDistance.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageDistance.Name = "ClassMyTabPageDistance"
        Me.ClassMyTabPageDistance.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageDistance.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageDistance.TabIndex = 30
        Me.ClassMyTabPageDistance.Text = "里程"
        Me.ClassMyTabPageDistance.UseVisualStyleBackColor = True
        '
        'GroupBoxDis
        '
        Me.GroupBoxDis.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxDis.BackgroundImage = CType(resources.GetObject("GroupBoxDis.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxDis.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxDis.Controls.Add(Me.TextBoxDisSet)
        Me.GroupBoxDis.Controls.Add(Me.RadioButtonDisSet)
        Me.GroupBoxDis.Controls.Add(Me.RadioButtonDisQuery)
        Me.GroupBoxDis.Controls.Add(Me.RadioButtonDisClear)
        Me.GroupBoxDis.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxDis.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxDis.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxDis.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxDis.Name = "GroupBoxDis"
        Me.GroupBoxDis.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxDis.Size = New System.Drawing.Size(468, 91)
        Me.GroupBoxDis.TabIndex = 1
        Me.GroupBoxDis.TabStop = False
        Me.GroupBoxDis.Text = "里程操作"
        '
        'TextBoxDisSet
        '
        Me.TextBoxDisSet.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxDisSet.Location = New System.Drawing.Point(320, 35)
        Me.TextBoxDisSet.Name = "TextBoxDisSet"
        Me.TextBoxDisSet.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDisSet.TabIndex = 3
        Me.TextBoxDisSet.Visible = False
        '
        'RadioButtonDisSet
        '
        Me.RadioButtonDisSet.AutoSize = True
        Me.RadioButtonDisSet.Location = New System.Drawing.Point(240, 40)
        Me.RadioButtonDisSet.Name = "RadioButtonDisSet"
        Me.RadioButtonDisSet.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonDisSet.TabIndex = 2
        Me.RadioButtonDisSet.Text = "设置里程"
        Me.RadioButtonDisSet.UseVisualStyleBackColor = True
        '
        'RadioButtonDisQuery
        '
        Me.RadioButtonDisQuery.AutoSize = True
        Me.RadioButtonDisQuery.Checked = True
        Me.RadioButtonDisQuery.Location = New System.Drawing.Point(140, 40)
        Me.RadioButtonDisQuery.Name = "RadioButtonDisQuery"
        Me.RadioButtonDisQuery.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonDisQuery.TabIndex = 1
        Me.RadioButtonDisQuery.TabStop = True
        Me.RadioButtonDisQuery.Text = "查询里程"
        Me.RadioButtonDisQuery.UseVisualStyleBackColor = True
        '
        'RadioButtonDisClear
        '
        Me.RadioButtonDisClear.AutoSize = True
        Me.RadioButtonDisClear.Location = New System.Drawing.Point(40, 40)
        Me.RadioButtonDisClear.Name = "RadioButtonDisClear"
        Me.RadioButtonDisClear.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonDisClear.TabIndex = 0
        Me.RadioButtonDisClear.Text = "里程清零"
        Me.RadioButtonDisClear.UseVisualStyleBackColor = True
        '
        'ClassMyTabPageUpdate
        '
        Me.ClassMyTabPageUpdate.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageUpdate.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageUpdate.Name = "ClassMyTabPageUpdate"
        Me.ClassMyTabPageUpdate.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageUpdate.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageUpdate.TabIndex = 32
        Me.ClassMyTabPageUpdate.Text = "远程升级"
        Me.ClassMyTabPageUpdate.UseVisualStyleBackColor = True
        '
        'ClassMyTabPagePhoneSet
        '
        Me.ClassMyTabPagePhoneSet.Controls.Add(Me.GroupBox1)
        Me.ClassMyTabPagePhoneSet.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPagePhoneSet.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPagePhoneSet.Name = "ClassMyTabPagePhoneSet"
        Me.ClassMyTabPagePhoneSet.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPagePhoneSet.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPagePhoneSet.TabIndex = 34
        Me.ClassMyTabPagePhoneSet.Text = "打入打出设置"
        Me.ClassMyTabPagePhoneSet.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBox1.Controls.Add(Me.TextBoxPhoneNum)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ComboBoxPhoneSet)
        Me.GroupBox1.Controls.Add(Me.LabelPhoneNum)
        Me.GroupBox1.Controls.Add(Me.LabelStorePos)
        Me.GroupBox1.Controls.Add(Me.NumericUpDownStorePos)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(468, 100)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'TextBoxPhoneNum
        '
        Me.TextBoxPhoneNum.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxPhoneNum.Location = New System.Drawing.Point(320, 28)
        Me.TextBoxPhoneNum.Name = "TextBoxPhoneNum"
        Me.TextBoxPhoneNum.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxPhoneNum.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(128, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "打入打出："
        '
        'ComboBoxPhoneSet
        '
        Me.ComboBoxPhoneSet.FormattingEnabled = True
        Me.ComboBoxPhoneSet.Items.AddRange(New Object() {"打开", "关闭", "查询"})
        Me.ComboBoxPhoneSet.Location = New System.Drawing.Point(197, 28)
        Me.ComboBoxPhoneSet.Name = "ComboBoxPhoneSet"
        Me.ComboBoxPhoneSet.Size = New System.Drawing.Size(49, 20)
        Me.ComboBoxPhoneSet.TabIndex = 3
        Me.ComboBoxPhoneSet.Text = "打开"
        '
        'LabelPhoneNum
        '
        Me.LabelPhoneNum.AutoSize = True
        Me.LabelPhoneNum.BackColor = System.Drawing.Color.Transparent
        Me.LabelPhoneNum.Location = New System.Drawing.Point(250, 30)
        Me.LabelPhoneNum.Name = "LabelPhoneNum"
        Me.LabelPhoneNum.Size = New System.Drawing.Size(65, 12)
        Me.LabelPhoneNum.TabIndex = 2
        Me.LabelPhoneNum.Text = "电话号码："
        '
        'LabelStorePos
        '
        Me.LabelStorePos.AutoSize = True
        Me.LabelStorePos.BackColor = System.Drawing.Color.Transparent
        Me.LabelStorePos.Location = New System.Drawing.Point(8, 30)
        Me.LabelStorePos.Name = "LabelStorePos"
        Me.LabelStorePos.Size = New System.Drawing.Size(65, 12)
        Me.LabelStorePos.TabIndex = 1
        Me.LabelStorePos.Text = "存储位置："
        '
        'NumericUpDownStorePos
        '
        Me.NumericUpDownStorePos.Location = New System.Drawing.Point(78, 28)
        Me.NumericUpDownStorePos.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.NumericUpDownStorePos.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownStorePos.Name = "NumericUpDownStorePos"
        Me.NumericUpDownStorePos.Size = New System.Drawing.Size(51, 21)
        Me.NumericUpDownStorePos.TabIndex = 0
        Me.NumericUpDownStorePos.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ClassMyTabPageChannelAlert
        '
        Me.ClassMyTabPageChannelAlert.Controls.Add(Me.ComboBoxChannelAlertMode)
        Me.ClassMyTabPageChannelAlert.Controls.Add(Me.LabelChannelAlertMode)
        Me.ClassMyTabPageChannelAlert.Controls.Add(Me.NumericUpDownContinueTime)
        Me.ClassMyTabPageChannelAlert.Controls.Add(Me.LabelContinueTime)
        Me.ClassMyTabPageChannelAlert.Controls.Add(Me.ComboBoxHighAlertNum)
        Me.ClassMyTabPageChannelAlert.Controls.Add(Me.LabelHighAlertNum)
        Me.ClassMyTabPageChannelAlert.Controls.Add(Me.ComboBoxLowAlertNum)
        Me.ClassMyTabPageChannelAlert.Controls.Add(Me.LabelLowAlertNum)
        Me.ClassMyTabPageChannelAlert.Controls.Add(Me.NumericUpDownChannelNum)
        Me.ClassMyTabPageChannelAlert.Controls.Add(Me.LabelChannelNum)
        Me.ClassMyTabPageChannelAlert.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageChannelAlert.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageChannelAlert.Name = "ClassMyTabPageChannelAlert"
        Me.ClassMyTabPageChannelAlert.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageChannelAlert.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageChannelAlert.TabIndex = 35
        Me.ClassMyTabPageChannelAlert.Text = "温湿度报警"
        Me.ClassMyTabPageChannelAlert.UseVisualStyleBackColor = True
        '
        'ComboBoxChannelAlertMode
        '
        Me.ComboBoxChannelAlertMode.FormattingEnabled = True
        Me.ComboBoxChannelAlertMode.Items.AddRange(New Object() {"查询", "边沿触发", "电平触发"})
        Me.ComboBoxChannelAlertMode.Location = New System.Drawing.Point(212, 29)
        Me.ComboBoxChannelAlertMode.Name = "ComboBoxChannelAlertMode"
        Me.ComboBoxChannelAlertMode.Size = New System.Drawing.Size(97, 20)
        Me.ComboBoxChannelAlertMode.TabIndex = 10
        Me.ComboBoxChannelAlertMode.Text = "查询"
        '
        'LabelChannelAlertMode
        '
        Me.LabelChannelAlertMode.AutoSize = True
        Me.LabelChannelAlertMode.BackColor = System.Drawing.Color.Transparent
        Me.LabelChannelAlertMode.Location = New System.Drawing.Point(141, 32)
        Me.LabelChannelAlertMode.Name = "LabelChannelAlertMode"
        Me.LabelChannelAlertMode.Size = New System.Drawing.Size(65, 12)
        Me.LabelChannelAlertMode.TabIndex = 9
        Me.LabelChannelAlertMode.Text = "触发方式："
        '
        'NumericUpDownContinueTime
        '
        Me.NumericUpDownContinueTime.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownContinueTime.Location = New System.Drawing.Point(313, 71)
        Me.NumericUpDownContinueTime.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownContinueTime.Name = "NumericUpDownContinueTime"
        Me.NumericUpDownContinueTime.Size = New System.Drawing.Size(60, 21)
        Me.NumericUpDownContinueTime.TabIndex = 8
        Me.NumericUpDownContinueTime.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'LabelContinueTime
        '
        Me.LabelContinueTime.AutoSize = True
        Me.LabelContinueTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelContinueTime.Location = New System.Drawing.Point(255, 72)
        Me.LabelContinueTime.Name = "LabelContinueTime"
        Me.LabelContinueTime.Size = New System.Drawing.Size(65, 12)
        Me.LabelContinueTime.TabIndex = 7
        Me.LabelContinueTime.Text = "持续时间："
        '
        'ComboBoxHighAlertNum
        '
        Me.ComboBoxHighAlertNum.FormattingEnabled = True
        Me.ComboBoxHighAlertNum.Items.AddRange(New Object() {"取消"})
        Me.ComboBoxHighAlertNum.Location = New System.Drawing.Point(187, 70)
        Me.ComboBoxHighAlertNum.Name = "ComboBoxHighAlertNum"
        Me.ComboBoxHighAlertNum.Size = New System.Drawing.Size(63, 20)
        Me.ComboBoxHighAlertNum.TabIndex = 6
        '
        'LabelHighAlertNum
        '
        Me.LabelHighAlertNum.AutoSize = True
        Me.LabelHighAlertNum.BackColor = System.Drawing.Color.Transparent
        Me.LabelHighAlertNum.Location = New System.Drawing.Point(139, 71)
        Me.LabelHighAlertNum.Name = "LabelHighAlertNum"
        Me.LabelHighAlertNum.Size = New System.Drawing.Size(53, 12)
        Me.LabelHighAlertNum.TabIndex = 5
        Me.LabelHighAlertNum.Text = "高阀值："
        '
        'ComboBoxLowAlertNum
        '
        Me.ComboBoxLowAlertNum.FormattingEnabled = True
        Me.ComboBoxLowAlertNum.Items.AddRange(New Object() {"取消"})
        Me.ComboBoxLowAlertNum.Location = New System.Drawing.Point(63, 70)
        Me.ComboBoxLowAlertNum.Name = "ComboBoxLowAlertNum"
        Me.ComboBoxLowAlertNum.Size = New System.Drawing.Size(69, 20)
        Me.ComboBoxLowAlertNum.TabIndex = 4
        '
        'LabelLowAlertNum
        '
        Me.LabelLowAlertNum.AutoSize = True
        Me.LabelLowAlertNum.BackColor = System.Drawing.Color.Transparent
        Me.LabelLowAlertNum.Location = New System.Drawing.Point(14, 71)
        Me.LabelLowAlertNum.Name = "LabelLowAlertNum"
        Me.LabelLowAlertNum.Size = New System.Drawing.Size(53, 12)
        Me.LabelLowAlertNum.TabIndex = 3
        Me.LabelLowAlertNum.Text = "低阀值："
        '
        'NumericUpDownChannelNum
        '
        Me.NumericUpDownChannelNum.Location = New System.Drawing.Point(63, 32)
        Me.NumericUpDownChannelNum.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.NumericUpDownChannelNum.Name = "NumericUpDownChannelNum"
        Me.NumericUpDownChannelNum.Size = New System.Drawing.Size(34, 21)
        Me.NumericUpDownChannelNum.TabIndex = 2
        '
        'LabelChannelNum
        '
        Me.LabelChannelNum.AutoSize = True
        Me.LabelChannelNum.BackColor = System.Drawing.Color.Transparent
        Me.LabelChannelNum.Location = New System.Drawing.Point(16, 33)
        Me.LabelChannelNum.Name = "LabelChannelNum"
        Me.LabelChannelNum.Size = New System.Drawing.Size(41, 12)
        Me.LabelChannelNum.TabIndex = 1
        Me.LabelChannelNum.Text = "通道："
        '
        'ClassMyTabPageOilAlert
        '
        Me.ClassMyTabPageOilAlert.Controls.Add(Me.GroupBoxOilAlert)
        Me.ClassMyTabPageOilAlert.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageOilAlert.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageOilAlert.Name = "ClassMyTabPageOilAlert"
        Me.ClassMyTabPageOilAlert.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageOilAlert.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageOilAlert.TabIndex = 36
        Me.ClassMyTabPageOilAlert.Text = "耗油报警"
        Me.ClassMyTabPageOilAlert.UseVisualStyleBackColor = True
        '
        'GroupBoxOilAlert
        '
        Me.GroupBoxOilAlert.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxOilAlert.BackgroundImage = CType(resources.GetObject("GroupBoxOilAlert.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxOilAlert.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxOilAlert.Controls.Add(Me.ComboBoxOprMode)
        Me.GroupBoxOilAlert.Controls.Add(Me.LabelOprMode)
        Me.GroupBoxOilAlert.Controls.Add(Me.LabelOilAlertPercent)
        Me.GroupBoxOilAlert.Controls.Add(Me.NumericUpDownOilAlertValue)
        Me.GroupBoxOilAlert.Controls.Add(Me.LabelOilAlertValue)
        Me.GroupBoxOilAlert.Controls.Add(Me.Label2)
        Me.GroupBoxOilAlert.Controls.Add(Me.TextBoxOilContinueTime)
        Me.GroupBoxOilAlert.Controls.Add(Me.LabelOilContinueTime)
        Me.GroupBoxOilAlert.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxOilAlert.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxOilAlert.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxOilAlert.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxOilAlert.Name = "GroupBoxOilAlert"
        Me.GroupBoxOilAlert.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxOilAlert.Size = New System.Drawing.Size(468, 102)
        Me.GroupBoxOilAlert.TabIndex = 1
        Me.GroupBoxOilAlert.TabStop = False
        '
        'ComboBoxOprMode
        '
        Me.ComboBoxOprMode.FormattingEnabled = True
        Me.ComboBoxOprMode.Items.AddRange(New Object() {"查询", "取消", "开启"})
        Me.ComboBoxOprMode.Location = New System.Drawing.Point(192, 73)
        Me.ComboBoxOprMode.Name = "ComboBoxOprMode"
        Me.ComboBoxOprMode.Size = New System.Drawing.Size(56, 20)
        Me.ComboBoxOprMode.TabIndex = 7
        Me.ComboBoxOprMode.Text = "开启"
        '
        'LabelOprMode
        '
        Me.LabelOprMode.AutoSize = True
        Me.LabelOprMode.BackColor = System.Drawing.Color.Transparent
        Me.LabelOprMode.Location = New System.Drawing.Point(94, 76)
        Me.LabelOprMode.Name = "LabelOprMode"
        Me.LabelOprMode.Size = New System.Drawing.Size(65, 12)
        Me.LabelOprMode.TabIndex = 6
        Me.LabelOprMode.Text = "操作方式："
        '
        'LabelOilAlertPercent
        '
        Me.LabelOilAlertPercent.AutoSize = True
        Me.LabelOilAlertPercent.BackColor = System.Drawing.Color.Transparent
        Me.LabelOilAlertPercent.Location = New System.Drawing.Point(247, 46)
        Me.LabelOilAlertPercent.Name = "LabelOilAlertPercent"
        Me.LabelOilAlertPercent.Size = New System.Drawing.Size(17, 12)
        Me.LabelOilAlertPercent.TabIndex = 5
        Me.LabelOilAlertPercent.Text = "％"
        '
        'NumericUpDownOilAlertValue
        '
        Me.NumericUpDownOilAlertValue.Location = New System.Drawing.Point(192, 44)
        Me.NumericUpDownOilAlertValue.Name = "NumericUpDownOilAlertValue"
        Me.NumericUpDownOilAlertValue.Size = New System.Drawing.Size(49, 21)
        Me.NumericUpDownOilAlertValue.TabIndex = 4
        '
        'LabelOilAlertValue
        '
        Me.LabelOilAlertValue.AutoSize = True
        Me.LabelOilAlertValue.BackColor = System.Drawing.Color.Transparent
        Me.LabelOilAlertValue.Location = New System.Drawing.Point(94, 48)
        Me.LabelOilAlertValue.Name = "LabelOilAlertValue"
        Me.LabelOilAlertValue.Size = New System.Drawing.Size(101, 12)
        Me.LabelOilAlertValue.TabIndex = 3
        Me.LabelOilAlertValue.Text = "耗油变化报警值："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(254, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "(5 ~ 255秒)"
        '
        'TextBoxOilContinueTime
        '
        Me.TextBoxOilContinueTime.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxOilContinueTime.Location = New System.Drawing.Point(192, 18)
        Me.TextBoxOilContinueTime.Name = "TextBoxOilContinueTime"
        Me.TextBoxOilContinueTime.Size = New System.Drawing.Size(56, 21)
        Me.TextBoxOilContinueTime.TabIndex = 1
        Me.TextBoxOilContinueTime.Text = "20"
        '
        'LabelOilContinueTime
        '
        Me.LabelOilContinueTime.AutoSize = True
        Me.LabelOilContinueTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelOilContinueTime.Location = New System.Drawing.Point(94, 21)
        Me.LabelOilContinueTime.Name = "LabelOilContinueTime"
        Me.LabelOilContinueTime.Size = New System.Drawing.Size(65, 12)
        Me.LabelOilContinueTime.TabIndex = 0
        Me.LabelOilContinueTime.Text = "持续时间："
        '
        'ClassMyTabPageWeiYiAlert
        '
        Me.ClassMyTabPageWeiYiAlert.Controls.Add(Me.TextBoxAreaAlert)
        Me.ClassMyTabPageWeiYiAlert.Controls.Add(Me.LabelWeiYiDemo)
        Me.ClassMyTabPageWeiYiAlert.Controls.Add(Me.LabelAreaAlert)
        Me.ClassMyTabPageWeiYiAlert.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageWeiYiAlert.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageWeiYiAlert.Name = "ClassMyTabPageWeiYiAlert"
        Me.ClassMyTabPageWeiYiAlert.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageWeiYiAlert.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageWeiYiAlert.TabIndex = 37
        Me.ClassMyTabPageWeiYiAlert.Text = "位移报警"
        Me.ClassMyTabPageWeiYiAlert.UseVisualStyleBackColor = True
        '
        'TextBoxAreaAlert
        '
        Me.TextBoxAreaAlert.Location = New System.Drawing.Point(223, 34)
        Me.TextBoxAreaAlert.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxAreaAlert.Mask = "99999"
        Me.TextBoxAreaAlert.Name = "TextBoxAreaAlert"
        Me.TextBoxAreaAlert.Size = New System.Drawing.Size(76, 21)
        Me.TextBoxAreaAlert.TabIndex = 7
        Me.TextBoxAreaAlert.Text = "50"
        Me.TextBoxAreaAlert.ValidatingType = GetType(Integer)
        '
        'LabelWeiYiDemo
        '
        Me.LabelWeiYiDemo.AutoSize = True
        Me.LabelWeiYiDemo.BackColor = System.Drawing.Color.Transparent
        Me.LabelWeiYiDemo.Location = New System.Drawing.Point(331, 37)
        Me.LabelWeiYiDemo.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelWeiYiDemo.Name = "LabelWeiYiDemo"
        Me.LabelWeiYiDemo.Size = New System.Drawing.Size(125, 12)
        Me.LabelWeiYiDemo.TabIndex = 6
        Me.LabelWeiYiDemo.Text = "0关闭,建议在20米以上"
        '
        'LabelAreaAlert
        '
        Me.LabelAreaAlert.AutoSize = True
        Me.LabelAreaAlert.BackColor = System.Drawing.Color.Transparent
        Me.LabelAreaAlert.Location = New System.Drawing.Point(144, 37)
        Me.LabelAreaAlert.Name = "LabelAreaAlert"
        Me.LabelAreaAlert.Size = New System.Drawing.Size(77, 12)
        Me.LabelAreaAlert.TabIndex = 3
        Me.LabelAreaAlert.Text = "区域范围(米)"
        '
        'ClassMyTabPageDriveLongTime
        '
        Me.ClassMyTabPageDriveLongTime.Controls.Add(Me.GroupBoxDriveLongTime)
        Me.ClassMyTabPageDriveLongTime.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageDriveLongTime.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageDriveLongTime.Name = "ClassMyTabPageDriveLongTime"
        Me.ClassMyTabPageDriveLongTime.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageDriveLongTime.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageDriveLongTime.TabIndex = 38
        Me.ClassMyTabPageDriveLongTime.Text = "疲劳驾驶"
        Me.ClassMyTabPageDriveLongTime.UseVisualStyleBackColor = True
        '
        'GroupBoxDriveLongTime
        '
        Me.GroupBoxDriveLongTime.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxDriveLongTime.BackgroundImage = CType(resources.GetObject("GroupBoxDriveLongTime.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxDriveLongTime.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxDriveLongTime.Controls.Add(Me.GroupBox2)
        Me.GroupBoxDriveLongTime.Controls.Add(Me.MaskedTextBoxDriveLongTimeRest)
        Me.GroupBoxDriveLongTime.Controls.Add(Me.Label3)
        Me.GroupBoxDriveLongTime.Controls.Add(Me.MaskedTextBoxDriveLongTime)
        Me.GroupBoxDriveLongTime.Controls.Add(Me.LabelDriveLongTime)
        Me.GroupBoxDriveLongTime.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxDriveLongTime.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxDriveLongTime.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxDriveLongTime.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxDriveLongTime.Name = "GroupBoxDriveLongTime"
        Me.GroupBoxDriveLongTime.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxDriveLongTime.Size = New System.Drawing.Size(468, 100)
        Me.GroupBoxDriveLongTime.TabIndex = 1
        Me.GroupBoxDriveLongTime.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.BackgroundImage = CType(resources.GetObject("GroupBox2.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBox2.Controls.Add(Me.RadioButtonDriveLongTimeSet)
        Me.GroupBox2.Controls.Add(Me.RadioButtonDriveLongTimeQuery)
        Me.GroupBox2.Controls.Add(Me.RadioButtonDriveLongTimeCancel)
        Me.GroupBox2.ForeColor = System.Drawing.Color.Black
        Me.GroupBox2.Location = New System.Drawing.Point(35, 45)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(235, 37)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        '
        'RadioButtonDriveLongTimeSet
        '
        Me.RadioButtonDriveLongTimeSet.AutoSize = True
        Me.RadioButtonDriveLongTimeSet.Location = New System.Drawing.Point(162, 15)
        Me.RadioButtonDriveLongTimeSet.Name = "RadioButtonDriveLongTimeSet"
        Me.RadioButtonDriveLongTimeSet.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonDriveLongTimeSet.TabIndex = 2
        Me.RadioButtonDriveLongTimeSet.Text = "设置"
        Me.RadioButtonDriveLongTimeSet.UseVisualStyleBackColor = True
        '
        'RadioButtonDriveLongTimeQuery
        '
        Me.RadioButtonDriveLongTimeQuery.AutoSize = True
        Me.RadioButtonDriveLongTimeQuery.Checked = True
        Me.RadioButtonDriveLongTimeQuery.Location = New System.Drawing.Point(88, 15)
        Me.RadioButtonDriveLongTimeQuery.Name = "RadioButtonDriveLongTimeQuery"
        Me.RadioButtonDriveLongTimeQuery.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonDriveLongTimeQuery.TabIndex = 1
        Me.RadioButtonDriveLongTimeQuery.TabStop = True
        Me.RadioButtonDriveLongTimeQuery.Text = "查询"
        Me.RadioButtonDriveLongTimeQuery.UseVisualStyleBackColor = True
        '
        'RadioButtonDriveLongTimeCancel
        '
        Me.RadioButtonDriveLongTimeCancel.AutoSize = True
        Me.RadioButtonDriveLongTimeCancel.Location = New System.Drawing.Point(6, 15)
        Me.RadioButtonDriveLongTimeCancel.Name = "RadioButtonDriveLongTimeCancel"
        Me.RadioButtonDriveLongTimeCancel.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonDriveLongTimeCancel.TabIndex = 0
        Me.RadioButtonDriveLongTimeCancel.Text = "取消"
        Me.RadioButtonDriveLongTimeCancel.UseVisualStyleBackColor = True
        '
        'MaskedTextBoxDriveLongTimeRest
        '
        Me.MaskedTextBoxDriveLongTimeRest.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.MaskedTextBoxDriveLongTimeRest.Location = New System.Drawing.Point(319, 18)
        Me.MaskedTextBoxDriveLongTimeRest.Mask = "999"
        Me.MaskedTextBoxDriveLongTimeRest.Name = "MaskedTextBoxDriveLongTimeRest"
        Me.MaskedTextBoxDriveLongTimeRest.Size = New System.Drawing.Size(51, 21)
        Me.MaskedTextBoxDriveLongTimeRest.TabIndex = 5
        Me.MaskedTextBoxDriveLongTimeRest.Text = "30"
        Me.MaskedTextBoxDriveLongTimeRest.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(200, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "休息时间：（分钟）"
        '
        'MaskedTextBoxDriveLongTime
        '
        Me.MaskedTextBoxDriveLongTime.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.MaskedTextBoxDriveLongTime.Location = New System.Drawing.Point(140, 18)
        Me.MaskedTextBoxDriveLongTime.Mask = "999"
        Me.MaskedTextBoxDriveLongTime.Name = "MaskedTextBoxDriveLongTime"
        Me.MaskedTextBoxDriveLongTime.Size = New System.Drawing.Size(54, 21)
        Me.MaskedTextBoxDriveLongTime.TabIndex = 1
        Me.MaskedTextBoxDriveLongTime.Text = "300"
        Me.MaskedTextBoxDriveLongTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelDriveLongTime
        '
        Me.LabelDriveLongTime.AutoSize = True
        Me.LabelDriveLongTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelDriveLongTime.Location = New System.Drawing.Point(33, 21)
        Me.LabelDriveLongTime.Name = "LabelDriveLongTime"
        Me.LabelDriveLongTime.Size = New System.Drawing.Size(101, 12)
        Me.LabelDriveLongTime.TabIndex = 0
        Me.LabelDriveLongTime.Text = "驾驶时间：(分钟)"
        '
        'ClassMyTabPageLowSpeedAlert
        '
        Me.ClassMyTabPageLowSpeedAlert.Controls.Add(Me.MaskedTextBoxLowSpeed)
        Me.ClassMyTabPageLowSpeedAlert.Controls.Add(Me.ComboBoxLowSpeedAlert)
        Me.ClassMyTabPageLowSpeedAlert.Controls.Add(Me.Label4)
        Me.ClassMyTabPageLowSpeedAlert.Controls.Add(Me.LabelLowSpeedAlert)
        Me.ClassMyTabPageLowSpeedAlert.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageLowSpeedAlert.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageLowSpeedAlert.Name = "ClassMyTabPageLowSpeedAlert"
        Me.ClassMyTabPageLowSpeedAlert.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageLowSpeedAlert.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageLowSpeedAlert.TabIndex = 39
        Me.ClassMyTabPageLowSpeedAlert.Text = "怠速报警"
        Me.ClassMyTabPageLowSpeedAlert.UseVisualStyleBackColor = True
        '
        'MaskedTextBoxLowSpeed
        '
        Me.MaskedTextBoxLowSpeed.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.MaskedTextBoxLowSpeed.Location = New System.Drawing.Point(110, 24)
        Me.MaskedTextBoxLowSpeed.Name = "MaskedTextBoxLowSpeed"
        Me.MaskedTextBoxLowSpeed.Size = New System.Drawing.Size(87, 21)
        Me.MaskedTextBoxLowSpeed.TabIndex = 5
        Me.MaskedTextBoxLowSpeed.Text = "20"
        '
        'ComboBoxLowSpeedAlert
        '
        Me.ComboBoxLowSpeedAlert.FormattingEnabled = True
        Me.ComboBoxLowSpeedAlert.Items.AddRange(New Object() {"查询", "设置", "取消"})
        Me.ComboBoxLowSpeedAlert.Location = New System.Drawing.Point(303, 24)
        Me.ComboBoxLowSpeedAlert.Name = "ComboBoxLowSpeedAlert"
        Me.ComboBoxLowSpeedAlert.Size = New System.Drawing.Size(69, 20)
        Me.ComboBoxLowSpeedAlert.TabIndex = 4
        Me.ComboBoxLowSpeedAlert.Text = "查询"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(202, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(95, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "分钟，0表示关闭"
        '
        'LabelLowSpeedAlert
        '
        Me.LabelLowSpeedAlert.AutoSize = True
        Me.LabelLowSpeedAlert.BackColor = System.Drawing.Color.Transparent
        Me.LabelLowSpeedAlert.Location = New System.Drawing.Point(26, 27)
        Me.LabelLowSpeedAlert.Name = "LabelLowSpeedAlert"
        Me.LabelLowSpeedAlert.Size = New System.Drawing.Size(89, 12)
        Me.LabelLowSpeedAlert.TabIndex = 1
        Me.LabelLowSpeedAlert.Text = "最长怠速时长："
        '
        'ClassMyTabPageSetDistance
        '
        Me.ClassMyTabPageSetDistance.Controls.Add(Me.GroupBoxSetDistance)
        Me.ClassMyTabPageSetDistance.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageSetDistance.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageSetDistance.Name = "ClassMyTabPageSetDistance"
        Me.ClassMyTabPageSetDistance.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageSetDistance.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageSetDistance.TabIndex = 40
        Me.ClassMyTabPageSetDistance.Text = "定距上报"
        Me.ClassMyTabPageSetDistance.UseVisualStyleBackColor = True
        '
        'GroupBoxSetDistance
        '
        Me.GroupBoxSetDistance.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxSetDistance.BackgroundImage = CType(resources.GetObject("GroupBoxSetDistance.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxSetDistance.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxSetDistance.Controls.Add(Me.MaskedTextBoxDistanceEmergency)
        Me.GroupBoxSetDistance.Controls.Add(Me.MaskedTextBoxDistanceSleep)
        Me.GroupBoxSetDistance.Controls.Add(Me.MaskedTextBoxDistanceDriverNotLogin)
        Me.GroupBoxSetDistance.Controls.Add(Me.LabelDistanceEmergency)
        Me.GroupBoxSetDistance.Controls.Add(Me.LabelDistanceSleep)
        Me.GroupBoxSetDistance.Controls.Add(Me.LabelDistanceDriveNotLogin)
        Me.GroupBoxSetDistance.Controls.Add(Me.LabelSetDistance)
        Me.GroupBoxSetDistance.Controls.Add(Me.MaskedTextBoxSetDistance)
        Me.GroupBoxSetDistance.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxSetDistance.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxSetDistance.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxSetDistance.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.GroupBoxSetDistance.Name = "GroupBoxSetDistance"
        Me.GroupBoxSetDistance.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.GroupBoxSetDistance.Size = New System.Drawing.Size(468, 102)
        Me.GroupBoxSetDistance.TabIndex = 3
        Me.GroupBoxSetDistance.TabStop = False
        Me.GroupBoxSetDistance.Text = "定距上报方案"
        '
        'MaskedTextBoxDistanceEmergency
        '
        Me.MaskedTextBoxDistanceEmergency.Location = New System.Drawing.Point(350, 50)
        Me.MaskedTextBoxDistanceEmergency.Margin = New System.Windows.Forms.Padding(2)
        Me.MaskedTextBoxDistanceEmergency.Mask = "999"
        Me.MaskedTextBoxDistanceEmergency.Name = "MaskedTextBoxDistanceEmergency"
        Me.MaskedTextBoxDistanceEmergency.Size = New System.Drawing.Size(76, 21)
        Me.MaskedTextBoxDistanceEmergency.TabIndex = 10
        Me.MaskedTextBoxDistanceEmergency.Text = "200"
        '
        'MaskedTextBoxDistanceSleep
        '
        Me.MaskedTextBoxDistanceSleep.Location = New System.Drawing.Point(106, 50)
        Me.MaskedTextBoxDistanceSleep.Margin = New System.Windows.Forms.Padding(2)
        Me.MaskedTextBoxDistanceSleep.Mask = "999"
        Me.MaskedTextBoxDistanceSleep.Name = "MaskedTextBoxDistanceSleep"
        Me.MaskedTextBoxDistanceSleep.Size = New System.Drawing.Size(76, 21)
        Me.MaskedTextBoxDistanceSleep.TabIndex = 9
        Me.MaskedTextBoxDistanceSleep.Text = "200"
        '
        'MaskedTextBoxDistanceDriverNotLogin
        '
        Me.MaskedTextBoxDistanceDriverNotLogin.Location = New System.Drawing.Point(350, 20)
        Me.MaskedTextBoxDistanceDriverNotLogin.Margin = New System.Windows.Forms.Padding(2)
        Me.MaskedTextBoxDistanceDriverNotLogin.Mask = "999"
        Me.MaskedTextBoxDistanceDriverNotLogin.Name = "MaskedTextBoxDistanceDriverNotLogin"
        Me.MaskedTextBoxDistanceDriverNotLogin.Size = New System.Drawing.Size(76, 21)
        Me.MaskedTextBoxDistanceDriverNotLogin.TabIndex = 8
        Me.MaskedTextBoxDistanceDriverNotLogin.Text = "200"
        '
        'LabelDistanceEmergency
        '
        Me.LabelDistanceEmergency.AutoSize = True
        Me.LabelDistanceEmergency.BackColor = System.Drawing.Color.Transparent
        Me.LabelDistanceEmergency.Location = New System.Drawing.Point(195, 53)
        Me.LabelDistanceEmergency.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelDistanceEmergency.Name = "LabelDistanceEmergency"
        Me.LabelDistanceEmergency.Size = New System.Drawing.Size(137, 12)
        Me.LabelDistanceEmergency.TabIndex = 6
        Me.LabelDistanceEmergency.Text = "紧急报警时距离（米）："
        '
        'LabelDistanceSleep
        '
        Me.LabelDistanceSleep.AutoSize = True
        Me.LabelDistanceSleep.BackColor = System.Drawing.Color.Transparent
        Me.LabelDistanceSleep.Location = New System.Drawing.Point(4, 53)
        Me.LabelDistanceSleep.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelDistanceSleep.Name = "LabelDistanceSleep"
        Me.LabelDistanceSleep.Size = New System.Drawing.Size(113, 12)
        Me.LabelDistanceSleep.TabIndex = 4
        Me.LabelDistanceSleep.Text = "休眠时距离（米）："
        '
        'LabelDistanceDriveNotLogin
        '
        Me.LabelDistanceDriveNotLogin.AutoSize = True
        Me.LabelDistanceDriveNotLogin.BackColor = System.Drawing.Color.Transparent
        Me.LabelDistanceDriveNotLogin.Location = New System.Drawing.Point(194, 24)
        Me.LabelDistanceDriveNotLogin.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelDistanceDriveNotLogin.Name = "LabelDistanceDriveNotLogin"
        Me.LabelDistanceDriveNotLogin.Size = New System.Drawing.Size(161, 12)
        Me.LabelDistanceDriveNotLogin.TabIndex = 2
        Me.LabelDistanceDriveNotLogin.Text = "驾驶员未登录时距离（米）："
        '
        'LabelSetDistance
        '
        Me.LabelSetDistance.AutoSize = True
        Me.LabelSetDistance.BackColor = System.Drawing.Color.Transparent
        Me.LabelSetDistance.Location = New System.Drawing.Point(4, 25)
        Me.LabelSetDistance.Name = "LabelSetDistance"
        Me.LabelSetDistance.Size = New System.Drawing.Size(65, 12)
        Me.LabelSetDistance.TabIndex = 0
        Me.LabelSetDistance.Text = "距离(米)："
        '
        'MaskedTextBoxSetDistance
        '
        Me.MaskedTextBoxSetDistance.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.MaskedTextBoxSetDistance.Location = New System.Drawing.Point(106, 20)
        Me.MaskedTextBoxSetDistance.Mask = "999"
        Me.MaskedTextBoxSetDistance.Name = "MaskedTextBoxSetDistance"
        Me.MaskedTextBoxSetDistance.Size = New System.Drawing.Size(76, 21)
        Me.MaskedTextBoxSetDistance.TabIndex = 1
        Me.MaskedTextBoxSetDistance.Text = "200"
        '
        'ClassMyTabPageComControl
        '
        Me.ClassMyTabPageComControl.Controls.Add(Me.CheckBoxComCtrlCancel)
        Me.ClassMyTabPageComControl.Controls.Add(Me.ComboBoxComControl)
        Me.ClassMyTabPageComControl.Controls.Add(Me.LabelComControl)
        Me.ClassMyTabPageComControl.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageComControl.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageComControl.Name = "ClassMyTabPageComControl"
        Me.ClassMyTabPageComControl.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageComControl.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageComControl.TabIndex = 41
        Me.ClassMyTabPageComControl.Text = "串口控制"
        Me.ClassMyTabPageComControl.UseVisualStyleBackColor = True
        '
        'CheckBoxComCtrlCancel
        '
        Me.CheckBoxComCtrlCancel.AutoSize = True
        Me.CheckBoxComCtrlCancel.Location = New System.Drawing.Point(165, 70)
        Me.CheckBoxComCtrlCancel.Name = "CheckBoxComCtrlCancel"
        Me.CheckBoxComCtrlCancel.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxComCtrlCancel.TabIndex = 3
        Me.CheckBoxComCtrlCancel.Text = "取消"
        '
        'ComboBoxComControl
        '
        Me.ComboBoxComControl.FormattingEnabled = True
        Me.ComboBoxComControl.Items.AddRange(New Object() {"东营油耗", "设备1", "设备2", "设备3", "设备4"})
        Me.ComboBoxComControl.Location = New System.Drawing.Point(165, 32)
        Me.ComboBoxComControl.Name = "ComboBoxComControl"
        Me.ComboBoxComControl.Size = New System.Drawing.Size(121, 20)
        Me.ComboBoxComControl.TabIndex = 1
        '
        'LabelComControl
        '
        Me.LabelComControl.AutoSize = True
        Me.LabelComControl.BackColor = System.Drawing.Color.Transparent
        Me.LabelComControl.Location = New System.Drawing.Point(98, 35)
        Me.LabelComControl.Name = "LabelComControl"
        Me.LabelComControl.Size = New System.Drawing.Size(53, 12)
        Me.LabelComControl.TabIndex = 0
        Me.LabelComControl.Text = "设备类型"
        '
        'ClassMyTabPageTaxiMsg
        '
        Me.ClassMyTabPageTaxiMsg.Controls.Add(Me.YLabelDstLat)
        Me.ClassMyTabPageTaxiMsg.Controls.Add(Me.YLabelDstLng)
        Me.ClassMyTabPageTaxiMsg.Controls.Add(Me.YLabelDepartLat)
        Me.ClassMyTabPageTaxiMsg.Controls.Add(Me.TextBoxDstLat)
        Me.ClassMyTabPageTaxiMsg.Controls.Add(Me.TextBoxDstLng)
        Me.ClassMyTabPageTaxiMsg.Controls.Add(Me.TextBoxDepartLat)
        Me.ClassMyTabPageTaxiMsg.Controls.Add(Me.TextBoxDepartLng)
        Me.ClassMyTabPageTaxiMsg.Controls.Add(Me.YLabelDepartLng)
        Me.ClassMyTabPageTaxiMsg.Controls.Add(Me.GroupBox3)
        Me.ClassMyTabPageTaxiMsg.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageTaxiMsg.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageTaxiMsg.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageTaxiMsg.Name = "ClassMyTabPageTaxiMsg"
        Me.ClassMyTabPageTaxiMsg.Padding = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageTaxiMsg.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageTaxiMsg.TabIndex = 42
        Me.ClassMyTabPageTaxiMsg.Text = "电召信息"
        Me.ClassMyTabPageTaxiMsg.UseVisualStyleBackColor = True
        '
        'YLabelDstLat
        '
        Me.YLabelDstLat.AutoSize = True
        Me.YLabelDstLat.BackColor = System.Drawing.Color.Transparent
        Me.YLabelDstLat.Location = New System.Drawing.Point(164, 142)
        Me.YLabelDstLat.Name = "YLabelDstLat"
        Me.YLabelDstLat.Size = New System.Drawing.Size(35, 12)
        Me.YLabelDstLat.TabIndex = 9
        Me.YLabelDstLat.Text = "目纬:"
        Me.YLabelDstLat.Visible = False
        '
        'YLabelDstLng
        '
        Me.YLabelDstLng.AutoSize = True
        Me.YLabelDstLng.BackColor = System.Drawing.Color.Transparent
        Me.YLabelDstLng.Location = New System.Drawing.Point(13, 143)
        Me.YLabelDstLng.Name = "YLabelDstLng"
        Me.YLabelDstLng.Size = New System.Drawing.Size(35, 12)
        Me.YLabelDstLng.TabIndex = 8
        Me.YLabelDstLng.Text = "目经:"
        Me.YLabelDstLng.Visible = False
        '
        'YLabelDepartLat
        '
        Me.YLabelDepartLat.AutoSize = True
        Me.YLabelDepartLat.BackColor = System.Drawing.Color.Transparent
        Me.YLabelDepartLat.Location = New System.Drawing.Point(164, 107)
        Me.YLabelDepartLat.Name = "YLabelDepartLat"
        Me.YLabelDepartLat.Size = New System.Drawing.Size(35, 12)
        Me.YLabelDepartLat.TabIndex = 7
        Me.YLabelDepartLat.Text = "起纬:"
        Me.YLabelDepartLat.Visible = False
        '
        'TextBoxDstLat
        '
        Me.TextBoxDstLat.Location = New System.Drawing.Point(198, 134)
        Me.TextBoxDstLat.Name = "TextBoxDstLat"
        Me.TextBoxDstLat.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDstLat.TabIndex = 6
        Me.TextBoxDstLat.Visible = False
        '
        'TextBoxDstLng
        '
        Me.TextBoxDstLng.Location = New System.Drawing.Point(57, 134)
    End Sub
End Class
