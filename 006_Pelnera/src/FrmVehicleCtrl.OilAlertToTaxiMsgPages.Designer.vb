Partial Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVehicleCtrl))
        '
        'LabelLowAlertNum
        '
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
        Me.TextBoxDstLng.Name = "TextBoxDstLng"
        Me.TextBoxDstLng.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDstLng.TabIndex = 5
        Me.TextBoxDstLng.Visible = False
        '
        'TextBoxDepartLat
        '
        Me.TextBoxDepartLat.Location = New System.Drawing.Point(198, 106)
        Me.TextBoxDepartLat.Name = "TextBoxDepartLat"
        Me.TextBoxDepartLat.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDepartLat.TabIndex = 4
        Me.TextBoxDepartLat.Visible = False
        '
        'TextBoxDepartLng
        '
        Me.TextBoxDepartLng.Location = New System.Drawing.Point(57, 107)
        Me.TextBoxDepartLng.Name = "TextBoxDepartLng"
        Me.TextBoxDepartLng.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDepartLng.TabIndex = 3
        Me.TextBoxDepartLng.Visible = False
        '
        'YLabelDepartLng
        '
        Me.YLabelDepartLng.AutoSize = True
        Me.YLabelDepartLng.BackColor = System.Drawing.Color.Transparent
        Me.YLabelDepartLng.Location = New System.Drawing.Point(10, 110)
        Me.YLabelDepartLng.Name = "YLabelDepartLng"
        Me.YLabelDepartLng.Size = New System.Drawing.Size(35, 12)
        Me.YLabelDepartLng.TabIndex = 2
        Me.YLabelDepartLng.Text = "起经:"
        Me.YLabelDepartLng.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.BackgroundImage = CType(resources.GetObject("GroupBox3.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBox3.Controls.Add(Me.ComboBoxTaxiMsgSex)
        Me.GroupBox3.Controls.Add(Me.LabelTaxiMsgName)
        Me.GroupBox3.Controls.Add(Me.TextBoxTaxiUserName)
        Me.GroupBox3.Controls.Add(Me.LabelTaxiMsgSex)
        Me.GroupBox3.Controls.Add(Me.DateTimePickerTaxiMsg)
        Me.GroupBox3.Controls.Add(Me.LabelTaxiMsgEnd)
        Me.GroupBox3.Controls.Add(Me.CheckBoxTaxiMsgYuYue)
        Me.GroupBox3.Controls.Add(Me.TextBoxTaxiMsgEnd)
        Me.GroupBox3.Controls.Add(Me.TextBoxTaxiPhoneNo)
        Me.GroupBox3.Controls.Add(Me.LabelTaxiMsgTel)
        Me.GroupBox3.Controls.Add(Me.TextBoxTaxiMsgStart)
        Me.GroupBox3.Controls.Add(Me.LabelTaxiMsgStart)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.ForeColor = System.Drawing.Color.Black
        Me.GroupBox3.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.GroupBox3.Size = New System.Drawing.Size(470, 104)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        '
        'ComboBoxTaxiMsgSex
        '
        Me.ComboBoxTaxiMsgSex.FormattingEnabled = True
        Me.ComboBoxTaxiMsgSex.Location = New System.Drawing.Point(380, 18)
        Me.ComboBoxTaxiMsgSex.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxTaxiMsgSex.Name = "ComboBoxTaxiMsgSex"
        Me.ComboBoxTaxiMsgSex.Size = New System.Drawing.Size(70, 20)
        Me.ComboBoxTaxiMsgSex.TabIndex = 11
        '
        'LabelTaxiMsgName
        '
        Me.LabelTaxiMsgName.AutoSize = True
        Me.LabelTaxiMsgName.BackColor = System.Drawing.Color.Transparent
        Me.LabelTaxiMsgName.Location = New System.Drawing.Point(173, 81)
        Me.LabelTaxiMsgName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelTaxiMsgName.Name = "LabelTaxiMsgName"
        Me.LabelTaxiMsgName.Size = New System.Drawing.Size(41, 12)
        Me.LabelTaxiMsgName.TabIndex = 4
        Me.LabelTaxiMsgName.Text = "姓名："
        Me.LabelTaxiMsgName.Visible = False
        '
        'TextBoxTaxiUserName
        '
        Me.TextBoxTaxiUserName.Location = New System.Drawing.Point(224, 78)
        Me.TextBoxTaxiUserName.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxTaxiUserName.Name = "TextBoxTaxiUserName"
        Me.TextBoxTaxiUserName.Size = New System.Drawing.Size(93, 21)
        Me.TextBoxTaxiUserName.TabIndex = 5
        Me.TextBoxTaxiUserName.Visible = False
        '
        'LabelTaxiMsgSex
        '
        Me.LabelTaxiMsgSex.AutoSize = True
        Me.LabelTaxiMsgSex.BackColor = System.Drawing.Color.Transparent
        Me.LabelTaxiMsgSex.Location = New System.Drawing.Point(337, 22)
        Me.LabelTaxiMsgSex.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelTaxiMsgSex.Name = "LabelTaxiMsgSex"
        Me.LabelTaxiMsgSex.Size = New System.Drawing.Size(41, 12)
        Me.LabelTaxiMsgSex.TabIndex = 10
        Me.LabelTaxiMsgSex.Text = "性别："
        '
        'DateTimePickerTaxiMsg
        '
        Me.DateTimePickerTaxiMsg.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        Me.DateTimePickerTaxiMsg.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerTaxiMsg.Location = New System.Drawing.Point(53, 47)
        Me.DateTimePickerTaxiMsg.Margin = New System.Windows.Forms.Padding(2)
        Me.DateTimePickerTaxiMsg.Name = "DateTimePickerTaxiMsg"
        Me.DateTimePickerTaxiMsg.Size = New System.Drawing.Size(139, 21)
        Me.DateTimePickerTaxiMsg.TabIndex = 9
        '
        'LabelTaxiMsgEnd
        '
        Me.LabelTaxiMsgEnd.AutoSize = True
        Me.LabelTaxiMsgEnd.BackColor = System.Drawing.Color.Transparent
        Me.LabelTaxiMsgEnd.Location = New System.Drawing.Point(3, 81)
        Me.LabelTaxiMsgEnd.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelTaxiMsgEnd.Name = "LabelTaxiMsgEnd"
        Me.LabelTaxiMsgEnd.Size = New System.Drawing.Size(53, 12)
        Me.LabelTaxiMsgEnd.TabIndex = 2
        Me.LabelTaxiMsgEnd.Text = "目的地："
        Me.LabelTaxiMsgEnd.Visible = False
        '
        'CheckBoxTaxiMsgYuYue
        '
        Me.CheckBoxTaxiMsgYuYue.AutoSize = True
        Me.CheckBoxTaxiMsgYuYue.Location = New System.Drawing.Point(8, 47)
        Me.CheckBoxTaxiMsgYuYue.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxTaxiMsgYuYue.Name = "CheckBoxTaxiMsgYuYue"
        Me.CheckBoxTaxiMsgYuYue.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxTaxiMsgYuYue.TabIndex = 8
        Me.CheckBoxTaxiMsgYuYue.Text = "预约"
        '
        'TextBoxTaxiMsgEnd
        '
        Me.TextBoxTaxiMsgEnd.Location = New System.Drawing.Point(53, 78)
    End Sub

End Class
