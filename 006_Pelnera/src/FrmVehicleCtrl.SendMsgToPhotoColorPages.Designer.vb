Partial Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVehicleCtrl))
        '
        'ClassMyTabPageSendMsg
        '
        Me.ClassMyTabPageSendMsg.TabIndex = 3
        Me.ClassMyTabPageSendMsg.Text = "发送消息"
        Me.ClassMyTabPageSendMsg.UseVisualStyleBackColor = True
        '
        'TextBoxSendMsg
        '
        Me.TextBoxSendMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxSendMsg.Location = New System.Drawing.Point(3, 3)
        Me.TextBoxSendMsg.Multiline = True
        Me.TextBoxSendMsg.Name = "TextBoxSendMsg"
        Me.TextBoxSendMsg.Size = New System.Drawing.Size(468, 160)
        Me.TextBoxSendMsg.TabIndex = 0
        '
        'ClassMyTabPageCut
        '
        Me.ClassMyTabPageCut.Controls.Add(Me.GroupBoxCut)
        Me.ClassMyTabPageCut.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageCut.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageCut.Name = "ClassMyTabPageCut"
        Me.ClassMyTabPageCut.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageCut.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageCut.TabIndex = 4
        Me.ClassMyTabPageCut.Text = "断油断电"
        Me.ClassMyTabPageCut.UseVisualStyleBackColor = True
        '
        'GroupBoxCut
        '
        Me.GroupBoxCut.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxCut.BackgroundImage = CType(resources.GetObject("GroupBoxCut.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxCut.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxCut.Controls.Add(Me.RadioButtonCutOff)
        Me.GroupBoxCut.Controls.Add(Me.RadioButtonNotCutOff)
        Me.GroupBoxCut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxCut.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxCut.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxCut.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxCut.Name = "GroupBoxCut"
        Me.GroupBoxCut.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxCut.Size = New System.Drawing.Size(468, 160)
        Me.GroupBoxCut.TabIndex = 3
        Me.GroupBoxCut.TabStop = False
        Me.GroupBoxCut.Text = "断油断电，请谨慎操作"
        '
        'RadioButtonCutOff
        '
        Me.RadioButtonCutOff.AutoSize = True
        Me.RadioButtonCutOff.Checked = True
        Me.RadioButtonCutOff.Location = New System.Drawing.Point(150, 20)
        Me.RadioButtonCutOff.Name = "RadioButtonCutOff"
        Me.RadioButtonCutOff.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonCutOff.TabIndex = 0
        Me.RadioButtonCutOff.TabStop = True
        Me.RadioButtonCutOff.Text = "断油断电"
        Me.RadioButtonCutOff.UseVisualStyleBackColor = True
        '
        'RadioButtonNotCutOff
        '
        Me.RadioButtonNotCutOff.AutoSize = True
        Me.RadioButtonNotCutOff.Location = New System.Drawing.Point(150, 60)
        Me.RadioButtonNotCutOff.Name = "RadioButtonNotCutOff"
        Me.RadioButtonNotCutOff.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonNotCutOff.TabIndex = 1
        Me.RadioButtonNotCutOff.Text = "通油通电"
        Me.RadioButtonNotCutOff.UseVisualStyleBackColor = True
        '
        'ClassMyTabPageModifyMsg
        '
        Me.ClassMyTabPageModifyMsg.Controls.Add(Me.GroupBoxModiMsg)
        Me.ClassMyTabPageModifyMsg.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageModifyMsg.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageModifyMsg.Name = "ClassMyTabPageModifyMsg"
        Me.ClassMyTabPageModifyMsg.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageModifyMsg.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageModifyMsg.TabIndex = 5
        Me.ClassMyTabPageModifyMsg.Text = "修改固定短消息"
        Me.ClassMyTabPageModifyMsg.UseVisualStyleBackColor = True
        '
        'GroupBoxModiMsg
        '
        Me.GroupBoxModiMsg.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxModiMsg.BackgroundImage = CType(resources.GetObject("GroupBoxModiMsg.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxModiMsg.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxModiMsg.Controls.Add(Me.LabelNO3)
        Me.GroupBoxModiMsg.Controls.Add(Me.TextBoxNO5)
        Me.GroupBoxModiMsg.Controls.Add(Me.LabelGroupNum)
        Me.GroupBoxModiMsg.Controls.Add(Me.TextBoxNO4)
        Me.GroupBoxModiMsg.Controls.Add(Me.NumericUpDownGroupNum)
        Me.GroupBoxModiMsg.Controls.Add(Me.LabelNO5)
        Me.GroupBoxModiMsg.Controls.Add(Me.LabelNO1)
        Me.GroupBoxModiMsg.Controls.Add(Me.LabelNO4)
        Me.GroupBoxModiMsg.Controls.Add(Me.TextBoxNO1)
        Me.GroupBoxModiMsg.Controls.Add(Me.TextBoxNO3)
        Me.GroupBoxModiMsg.Controls.Add(Me.LabelNO2)
        Me.GroupBoxModiMsg.Controls.Add(Me.TextBoxNO2)
        Me.GroupBoxModiMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxModiMsg.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxModiMsg.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxModiMsg.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxModiMsg.Name = "GroupBoxModiMsg"
        Me.GroupBoxModiMsg.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxModiMsg.Size = New System.Drawing.Size(468, 160)
        Me.GroupBoxModiMsg.TabIndex = 7
        Me.GroupBoxModiMsg.TabStop = False
        Me.GroupBoxModiMsg.Text = "修改固定短消息"
        '
        'LabelNO3
        '
        Me.LabelNO3.AutoSize = True
        Me.LabelNO3.BackColor = System.Drawing.Color.Transparent
        Me.LabelNO3.Location = New System.Drawing.Point(230, 40)
        Me.LabelNO3.Name = "LabelNO3"
        Me.LabelNO3.Size = New System.Drawing.Size(41, 12)
        Me.LabelNO3.TabIndex = 3
        Me.LabelNO3.Text = "第三条"
        '
        'TextBoxNO5
        '
        Me.TextBoxNO5.Location = New System.Drawing.Point(270, 55)
        Me.TextBoxNO5.MaxLength = 28
        Me.TextBoxNO5.Name = "TextBoxNO5"
        Me.TextBoxNO5.Size = New System.Drawing.Size(143, 21)
        Me.TextBoxNO5.TabIndex = 6
        '
        'LabelGroupNum
        '
        Me.LabelGroupNum.AutoSize = True
        Me.LabelGroupNum.BackColor = System.Drawing.Color.Transparent
        Me.LabelGroupNum.Location = New System.Drawing.Point(10, 20)
        Me.LabelGroupNum.Name = "LabelGroupNum"
        Me.LabelGroupNum.Size = New System.Drawing.Size(65, 12)
        Me.LabelGroupNum.TabIndex = 1
        Me.LabelGroupNum.Text = "选择组号："
        '
        'TextBoxNO4
        '
        Me.TextBoxNO4.Location = New System.Drawing.Point(80, 55)
        Me.TextBoxNO4.MaxLength = 28
        Me.TextBoxNO4.Name = "TextBoxNO4"
        Me.TextBoxNO4.Size = New System.Drawing.Size(143, 21)
        Me.TextBoxNO4.TabIndex = 5
        '
        'NumericUpDownGroupNum
        '
        Me.NumericUpDownGroupNum.Location = New System.Drawing.Point(80, 15)
        Me.NumericUpDownGroupNum.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDownGroupNum.Name = "NumericUpDownGroupNum"
        Me.NumericUpDownGroupNum.Size = New System.Drawing.Size(60, 21)
        Me.NumericUpDownGroupNum.TabIndex = 1
        '
        'LabelNO5
        '
        Me.LabelNO5.AutoSize = True
        Me.LabelNO5.BackColor = System.Drawing.Color.Transparent
        Me.LabelNO5.Location = New System.Drawing.Point(230, 60)
        Me.LabelNO5.Name = "LabelNO5"
        Me.LabelNO5.Size = New System.Drawing.Size(41, 12)
        Me.LabelNO5.TabIndex = 3
        Me.LabelNO5.Text = "第五条"
        '
        'LabelNO1
        '
        Me.LabelNO1.AutoSize = True
        Me.LabelNO1.BackColor = System.Drawing.Color.Transparent
        Me.LabelNO1.Location = New System.Drawing.Point(230, 20)
        Me.LabelNO1.Name = "LabelNO1"
        Me.LabelNO1.Size = New System.Drawing.Size(41, 12)
        Me.LabelNO1.TabIndex = 3
        Me.LabelNO1.Text = "第一条"
        '
        'LabelNO4
        '
        Me.LabelNO4.AutoSize = True
        Me.LabelNO4.BackColor = System.Drawing.Color.Transparent
        Me.LabelNO4.Location = New System.Drawing.Point(10, 60)
        Me.LabelNO4.Name = "LabelNO4"
        Me.LabelNO4.Size = New System.Drawing.Size(41, 12)
        Me.LabelNO4.TabIndex = 3
        Me.LabelNO4.Text = "第四条"
        '
        'TextBoxNO1
        '
        Me.TextBoxNO1.Location = New System.Drawing.Point(270, 15)
        Me.TextBoxNO1.MaxLength = 28
        Me.TextBoxNO1.Name = "TextBoxNO1"
        Me.TextBoxNO1.Size = New System.Drawing.Size(143, 21)
        Me.TextBoxNO1.TabIndex = 2
        '
        'TextBoxNO3
        '
        Me.TextBoxNO3.Location = New System.Drawing.Point(270, 35)
        Me.TextBoxNO3.MaxLength = 28
        Me.TextBoxNO3.Name = "TextBoxNO3"
        Me.TextBoxNO3.Size = New System.Drawing.Size(143, 21)
        Me.TextBoxNO3.TabIndex = 4
        '
        'LabelNO2
        '
        Me.LabelNO2.AutoSize = True
        Me.LabelNO2.BackColor = System.Drawing.Color.Transparent
        Me.LabelNO2.Location = New System.Drawing.Point(10, 40)
        Me.LabelNO2.Name = "LabelNO2"
        Me.LabelNO2.Size = New System.Drawing.Size(41, 12)
        Me.LabelNO2.TabIndex = 3
        Me.LabelNO2.Text = "第二条"
        '
        'TextBoxNO2
        '
        Me.TextBoxNO2.Location = New System.Drawing.Point(80, 35)
        Me.TextBoxNO2.MaxLength = 28
        Me.TextBoxNO2.Name = "TextBoxNO2"
        Me.TextBoxNO2.Size = New System.Drawing.Size(143, 21)
        Me.TextBoxNO2.TabIndex = 3
        '
        'ClassMyTabPageModifyID
        '
        Me.ClassMyTabPageModifyID.Controls.Add(Me.TextBoxNewID)
        Me.ClassMyTabPageModifyID.Controls.Add(Me.LabelNewIDNote)
        Me.ClassMyTabPageModifyID.Controls.Add(Me.LabelNewID)
        Me.ClassMyTabPageModifyID.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageModifyID.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageModifyID.Name = "ClassMyTabPageModifyID"
        Me.ClassMyTabPageModifyID.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageModifyID.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageModifyID.TabIndex = 6
        Me.ClassMyTabPageModifyID.Text = "修改车台ID"
        Me.ClassMyTabPageModifyID.UseVisualStyleBackColor = True
        '
        'TextBoxNewID
        '
        Me.TextBoxNewID.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxNewID.Location = New System.Drawing.Point(100, 15)
        Me.TextBoxNewID.Name = "TextBoxNewID"
        Me.TextBoxNewID.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxNewID.TabIndex = 4
        '
        'LabelNewIDNote
        '
        Me.LabelNewIDNote.AutoSize = True
        Me.LabelNewIDNote.BackColor = System.Drawing.Color.Transparent
        Me.LabelNewIDNote.Location = New System.Drawing.Point(200, 20)
        Me.LabelNewIDNote.Name = "LabelNewIDNote"
        Me.LabelNewIDNote.Size = New System.Drawing.Size(137, 12)
        Me.LabelNewIDNote.TabIndex = 3
        Me.LabelNewIDNote.Text = "请严格按照厂家格式输入"
        '
        'LabelNewID
        '
        Me.LabelNewID.AutoSize = True
        Me.LabelNewID.BackColor = System.Drawing.Color.Transparent
        Me.LabelNewID.Location = New System.Drawing.Point(10, 20)
        Me.LabelNewID.Name = "LabelNewID"
        Me.LabelNewID.Size = New System.Drawing.Size(77, 12)
        Me.LabelNewID.TabIndex = 1
        Me.LabelNewID.Text = "新的车台ID："
        '
        'ClassMyTabPageModifyIP
        '
        Me.ClassMyTabPageModifyIP.Controls.Add(Me.MaskedTextBoxModifyPort)
        Me.ClassMyTabPageModifyIP.Controls.Add(Me.LabelModifyPort)
        Me.ClassMyTabPageModifyIP.Controls.Add(Me.TextBoxModifyIP)
        Me.ClassMyTabPageModifyIP.Controls.Add(Me.LabelModifyIPNote)
        Me.ClassMyTabPageModifyIP.Controls.Add(Me.LabelModifyIP)
        Me.ClassMyTabPageModifyIP.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageModifyIP.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageModifyIP.Name = "ClassMyTabPageModifyIP"
        Me.ClassMyTabPageModifyIP.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageModifyIP.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageModifyIP.TabIndex = 7
        Me.ClassMyTabPageModifyIP.Text = "修改车台IP"
        Me.ClassMyTabPageModifyIP.UseVisualStyleBackColor = True
        '
        'MaskedTextBoxModifyPort
        '
        Me.MaskedTextBoxModifyPort.Location = New System.Drawing.Point(110, 53)
        Me.MaskedTextBoxModifyPort.Margin = New System.Windows.Forms.Padding(2)
        Me.MaskedTextBoxModifyPort.Mask = "99999"
        Me.MaskedTextBoxModifyPort.Name = "MaskedTextBoxModifyPort"
        Me.MaskedTextBoxModifyPort.Size = New System.Drawing.Size(76, 21)
        Me.MaskedTextBoxModifyPort.TabIndex = 6
        Me.MaskedTextBoxModifyPort.ValidatingType = GetType(Integer)
        '
        'LabelModifyPort
        '
        Me.LabelModifyPort.AutoSize = True
        Me.LabelModifyPort.BackColor = System.Drawing.Color.Transparent
        Me.LabelModifyPort.Location = New System.Drawing.Point(12, 55)
        Me.LabelModifyPort.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelModifyPort.Name = "LabelModifyPort"
        Me.LabelModifyPort.Size = New System.Drawing.Size(65, 12)
        Me.LabelModifyPort.TabIndex = 5
        Me.LabelModifyPort.Text = "新的端口："
        '
        'TextBoxModifyIP
        '
        Me.TextBoxModifyIP.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxModifyIP.Location = New System.Drawing.Point(110, 15)
        Me.TextBoxModifyIP.Name = "TextBoxModifyIP"
        Me.TextBoxModifyIP.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxModifyIP.TabIndex = 4
        '
        'LabelModifyIPNote
        '
        Me.LabelModifyIPNote.AutoSize = True
        Me.LabelModifyIPNote.BackColor = System.Drawing.Color.Transparent
        Me.LabelModifyIPNote.Location = New System.Drawing.Point(210, 20)
        Me.LabelModifyIPNote.Name = "LabelModifyIPNote"
        Me.LabelModifyIPNote.Size = New System.Drawing.Size(239, 12)
        Me.LabelModifyIPNote.TabIndex = 3
        Me.LabelModifyIPNote.Text = "请按照标准格式输入，如：124.124.063.063"
        '
        'LabelModifyIP
        '
        Me.LabelModifyIP.AutoSize = True
        Me.LabelModifyIP.BackColor = System.Drawing.Color.Transparent
        Me.LabelModifyIP.Location = New System.Drawing.Point(10, 20)
        Me.LabelModifyIP.Name = "LabelModifyIP"
        Me.LabelModifyIP.Size = New System.Drawing.Size(101, 12)
        Me.LabelModifyIP.TabIndex = 1
        Me.LabelModifyIP.Text = "新的目的IP地址："
        '
        'ClassMyTabPageCancelAlert
        '
        Me.ClassMyTabPageCancelAlert.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageCancelAlert.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageCancelAlert.Name = "ClassMyTabPageCancelAlert"
        Me.ClassMyTabPageCancelAlert.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageCancelAlert.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageCancelAlert.TabIndex = 8
        Me.ClassMyTabPageCancelAlert.Text = "取消报警"
        Me.ClassMyTabPageCancelAlert.UseVisualStyleBackColor = True
        '
        'ClassMyTabPageStopAlert
        '
        Me.ClassMyTabPageStopAlert.Controls.Add(Me.ComboBoxLongTimeStop)
        Me.ClassMyTabPageStopAlert.Controls.Add(Me.TextBoxStopTime)
        Me.ClassMyTabPageStopAlert.Controls.Add(Me.LabelStopAlertMemo)
        Me.ClassMyTabPageStopAlert.Controls.Add(Me.LabelStopTime)
        Me.ClassMyTabPageStopAlert.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageStopAlert.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageStopAlert.Name = "ClassMyTabPageStopAlert"
        Me.ClassMyTabPageStopAlert.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageStopAlert.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageStopAlert.TabIndex = 9
        Me.ClassMyTabPageStopAlert.Text = "停车超时报警"
        Me.ClassMyTabPageStopAlert.UseVisualStyleBackColor = True
        '
        'ComboBoxLongTimeStop
        '
        Me.ComboBoxLongTimeStop.FormattingEnabled = True
        Me.ComboBoxLongTimeStop.Items.AddRange(New Object() {"查询", "设置", "取消"})
        Me.ComboBoxLongTimeStop.Location = New System.Drawing.Point(331, 15)
        Me.ComboBoxLongTimeStop.Name = "ComboBoxLongTimeStop"
        Me.ComboBoxLongTimeStop.Size = New System.Drawing.Size(66, 20)
        Me.ComboBoxLongTimeStop.TabIndex = 5
        Me.ComboBoxLongTimeStop.Text = "查询"
        '
        'TextBoxStopTime
        '
        Me.TextBoxStopTime.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxStopTime.Location = New System.Drawing.Point(80, 15)
        Me.TextBoxStopTime.Mask = "999"
        Me.TextBoxStopTime.Name = "TextBoxStopTime"
        Me.TextBoxStopTime.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxStopTime.TabIndex = 4
        Me.TextBoxStopTime.Text = "20"
        Me.TextBoxStopTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelStopAlertMemo
        '
        Me.LabelStopAlertMemo.AutoSize = True
        Me.LabelStopAlertMemo.BackColor = System.Drawing.Color.Transparent
        Me.LabelStopAlertMemo.Location = New System.Drawing.Point(200, 20)
        Me.LabelStopAlertMemo.Name = "LabelStopAlertMemo"
        Me.LabelStopAlertMemo.Size = New System.Drawing.Size(71, 12)
        Me.LabelStopAlertMemo.TabIndex = 3
        Me.LabelStopAlertMemo.Text = "小于255分钟"
        '
        'LabelStopTime
        '
        Me.LabelStopTime.AutoSize = True
        Me.LabelStopTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelStopTime.Location = New System.Drawing.Point(10, 20)
        Me.LabelStopTime.Name = "LabelStopTime"
        Me.LabelStopTime.Size = New System.Drawing.Size(65, 12)
        Me.LabelStopTime.TabIndex = 0
        Me.LabelStopTime.Text = "超时时间："
        '
        'ClassMyTabPageSleep
        '
        Me.ClassMyTabPageSleep.Controls.Add(Me.RadioButtonUnSleep)
        Me.ClassMyTabPageSleep.Controls.Add(Me.RadioButtonEnterSleep)
        Me.ClassMyTabPageSleep.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageSleep.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageSleep.Name = "ClassMyTabPageSleep"
        Me.ClassMyTabPageSleep.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageSleep.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageSleep.TabIndex = 13
        Me.ClassMyTabPageSleep.Text = "睡眠"
        Me.ClassMyTabPageSleep.UseVisualStyleBackColor = True
        '
        'RadioButtonUnSleep
        '
        Me.RadioButtonUnSleep.AutoSize = True
        Me.RadioButtonUnSleep.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonUnSleep.Location = New System.Drawing.Point(150, 60)
        Me.RadioButtonUnSleep.Name = "RadioButtonUnSleep"
        Me.RadioButtonUnSleep.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonUnSleep.TabIndex = 1
        Me.RadioButtonUnSleep.Text = "解除睡眠"
        Me.RadioButtonUnSleep.UseVisualStyleBackColor = False
        '
        'RadioButtonEnterSleep
        '
        Me.RadioButtonEnterSleep.AutoSize = True
        Me.RadioButtonEnterSleep.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonEnterSleep.Checked = True
        Me.RadioButtonEnterSleep.Location = New System.Drawing.Point(150, 20)
        Me.RadioButtonEnterSleep.Name = "RadioButtonEnterSleep"
        Me.RadioButtonEnterSleep.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonEnterSleep.TabIndex = 0
        Me.RadioButtonEnterSleep.TabStop = True
        Me.RadioButtonEnterSleep.Text = "进入睡眠"
        Me.RadioButtonEnterSleep.UseVisualStyleBackColor = False
        '
        'ClassMyTabPageListen
        '
        Me.ClassMyTabPageListen.Controls.Add(Me.RadioButtonTalk)
        Me.ClassMyTabPageListen.Controls.Add(Me.RadioButtonBackUpCenter)
        Me.ClassMyTabPageListen.Controls.Add(Me.RadioButtonSetNo)
        Me.ClassMyTabPageListen.Controls.Add(Me.RadioButtonQueryNo)
        Me.ClassMyTabPageListen.Controls.Add(Me.MaskedTextBoxListenNo)
        Me.ClassMyTabPageListen.Controls.Add(Me.LabelListenNo)
        Me.ClassMyTabPageListen.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageListen.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageListen.Name = "ClassMyTabPageListen"
        Me.ClassMyTabPageListen.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageListen.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageListen.TabIndex = 14
        Me.ClassMyTabPageListen.Text = "监听"
        Me.ClassMyTabPageListen.UseVisualStyleBackColor = True
        '
        'RadioButtonTalk
        '
        Me.RadioButtonTalk.AutoSize = True
        Me.RadioButtonTalk.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonTalk.Location = New System.Drawing.Point(150, 93)
        Me.RadioButtonTalk.Name = "RadioButtonTalk"
        Me.RadioButtonTalk.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonTalk.TabIndex = 6
        Me.RadioButtonTalk.TabStop = True
        Me.RadioButtonTalk.Text = "通话"
        Me.RadioButtonTalk.UseVisualStyleBackColor = False
        '
        'RadioButtonBackUpCenter
        '
        Me.RadioButtonBackUpCenter.AutoSize = True
        Me.RadioButtonBackUpCenter.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonBackUpCenter.Location = New System.Drawing.Point(150, 70)
        Me.RadioButtonBackUpCenter.Name = "RadioButtonBackUpCenter"
        Me.RadioButtonBackUpCenter.Size = New System.Drawing.Size(95, 16)
        Me.RadioButtonBackUpCenter.TabIndex = 5
        Me.RadioButtonBackUpCenter.TabStop = True
        Me.RadioButtonBackUpCenter.Text = "直接监听号码"
        Me.RadioButtonBackUpCenter.UseVisualStyleBackColor = False
        '
        'RadioButtonSetNo
        '
        Me.RadioButtonSetNo.AutoSize = True
        Me.RadioButtonSetNo.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonSetNo.Location = New System.Drawing.Point(150, 47)
        Me.RadioButtonSetNo.Name = "RadioButtonSetNo"
        Me.RadioButtonSetNo.Size = New System.Drawing.Size(95, 16)
        Me.RadioButtonSetNo.TabIndex = 4
        Me.RadioButtonSetNo.Text = "设置监听号码"
        Me.RadioButtonSetNo.UseVisualStyleBackColor = False
        '
        'RadioButtonQueryNo
        '
        Me.RadioButtonQueryNo.AutoSize = True
        Me.RadioButtonQueryNo.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonQueryNo.Checked = True
        Me.RadioButtonQueryNo.Location = New System.Drawing.Point(150, 20)
        Me.RadioButtonQueryNo.Name = "RadioButtonQueryNo"
        Me.RadioButtonQueryNo.Size = New System.Drawing.Size(95, 16)
        Me.RadioButtonQueryNo.TabIndex = 3
        Me.RadioButtonQueryNo.TabStop = True
        Me.RadioButtonQueryNo.Text = "查询监听号码"
        Me.RadioButtonQueryNo.UseVisualStyleBackColor = False
        '
        'MaskedTextBoxListenNo
        '
        Me.MaskedTextBoxListenNo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.MaskedTextBoxListenNo.Location = New System.Drawing.Point(320, 46)
        Me.MaskedTextBoxListenNo.Name = "MaskedTextBoxListenNo"
        Me.MaskedTextBoxListenNo.Size = New System.Drawing.Size(100, 21)
        Me.MaskedTextBoxListenNo.TabIndex = 2
        Me.MaskedTextBoxListenNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.MaskedTextBoxListenNo.Visible = False
        '
        'LabelListenNo
        '
        Me.LabelListenNo.AutoSize = True
        Me.LabelListenNo.BackColor = System.Drawing.Color.Transparent
        Me.LabelListenNo.Location = New System.Drawing.Point(250, 49)
        Me.LabelListenNo.Name = "LabelListenNo"
        Me.LabelListenNo.Size = New System.Drawing.Size(65, 12)
        Me.LabelListenNo.TabIndex = 1
        Me.LabelListenNo.Text = "监听号码："
        Me.LabelListenNo.Visible = False
        '
        'ClassMyTabPageReset
        '
        Me.ClassMyTabPageReset.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageReset.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageReset.Name = "ClassMyTabPageReset"
        Me.ClassMyTabPageReset.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageReset.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageReset.TabIndex = 15
        Me.ClassMyTabPageReset.Text = "复位"
        Me.ClassMyTabPageReset.UseVisualStyleBackColor = True
        '
        'ClassMyTabPageTakePhoto
        '
        Me.ClassMyTabPageTakePhoto.Controls.Add(Me.GroupBoxTakePhoto)
        Me.ClassMyTabPageTakePhoto.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageTakePhoto.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageTakePhoto.Name = "ClassMyTabPageTakePhoto"
        Me.ClassMyTabPageTakePhoto.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageTakePhoto.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageTakePhoto.TabIndex = 16
        Me.ClassMyTabPageTakePhoto.Text = "拍摄图片"
        Me.ClassMyTabPageTakePhoto.UseVisualStyleBackColor = True
        '
        'GroupBoxTakePhoto
        '
        Me.GroupBoxTakePhoto.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxTakePhoto.BackgroundImage = CType(resources.GetObject("GroupBoxTakePhoto.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxTakePhoto.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxTakePhoto.Controls.Add(Me.RadioButtonBad)
        Me.GroupBoxTakePhoto.Controls.Add(Me.RadioButtonNormal)
        Me.GroupBoxTakePhoto.Controls.Add(Me.RadioButtonBetter)
        Me.GroupBoxTakePhoto.Controls.Add(Me.RadioButtonBest)
        Me.GroupBoxTakePhoto.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxTakePhoto.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxTakePhoto.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxTakePhoto.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxTakePhoto.Name = "GroupBoxTakePhoto"
        Me.GroupBoxTakePhoto.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxTakePhoto.Size = New System.Drawing.Size(468, 91)
        Me.GroupBoxTakePhoto.TabIndex = 0
        Me.GroupBoxTakePhoto.TabStop = False
        Me.GroupBoxTakePhoto.Text = "选择图片质量"
        '
        'RadioButtonBad
        '
        Me.RadioButtonBad.AutoSize = True
        Me.RadioButtonBad.Location = New System.Drawing.Point(320, 20)
        Me.RadioButtonBad.Name = "RadioButtonBad"
        Me.RadioButtonBad.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonBad.TabIndex = 3
        Me.RadioButtonBad.Text = "较差"
        Me.RadioButtonBad.UseVisualStyleBackColor = True
        '
        'RadioButtonNormal
        '
        Me.RadioButtonNormal.AutoSize = True
        Me.RadioButtonNormal.Location = New System.Drawing.Point(220, 20)
        Me.RadioButtonNormal.Name = "RadioButtonNormal"
        Me.RadioButtonNormal.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonNormal.TabIndex = 2
        Me.RadioButtonNormal.Text = "一般"
        Me.RadioButtonNormal.UseVisualStyleBackColor = True
        '
        'RadioButtonBetter
        '
        Me.RadioButtonBetter.AutoSize = True
        Me.RadioButtonBetter.Checked = True
        Me.RadioButtonBetter.Location = New System.Drawing.Point(120, 20)
        Me.RadioButtonBetter.Name = "RadioButtonBetter"
        Me.RadioButtonBetter.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonBetter.TabIndex = 1
        Me.RadioButtonBetter.TabStop = True
        Me.RadioButtonBetter.Text = "较好"
        Me.RadioButtonBetter.UseVisualStyleBackColor = True
        '
        'RadioButtonBest
        '
        Me.RadioButtonBest.AutoSize = True
        Me.RadioButtonBest.Location = New System.Drawing.Point(10, 20)
        Me.RadioButtonBest.Name = "RadioButtonBest"
        Me.RadioButtonBest.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonBest.TabIndex = 0
        Me.RadioButtonBest.Text = "最好"
        Me.RadioButtonBest.UseVisualStyleBackColor = True
        '
        'ClassMyTabPageReadPhoto
        '
        Me.ClassMyTabPageReadPhoto.Controls.Add(Me.GroupBoxReadPhoto)
        Me.ClassMyTabPageReadPhoto.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageReadPhoto.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageReadPhoto.Name = "ClassMyTabPageReadPhoto"
        Me.ClassMyTabPageReadPhoto.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageReadPhoto.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageReadPhoto.TabIndex = 17
        Me.ClassMyTabPageReadPhoto.Text = "读取图片"
        Me.ClassMyTabPageReadPhoto.UseVisualStyleBackColor = True
        '
        'GroupBoxReadPhoto
        '
        Me.GroupBoxReadPhoto.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxReadPhoto.BackgroundImage = CType(resources.GetObject("GroupBoxReadPhoto.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxReadPhoto.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxReadPhoto.Controls.Add(Me.LabelPhotoNum)
        Me.GroupBoxReadPhoto.Controls.Add(Me.TextBoxPhotoNum)
        Me.GroupBoxReadPhoto.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxReadPhoto.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxReadPhoto.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxReadPhoto.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxReadPhoto.Name = "GroupBoxReadPhoto"
        Me.GroupBoxReadPhoto.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxReadPhoto.Size = New System.Drawing.Size(468, 100)
        Me.GroupBoxReadPhoto.TabIndex = 3
        Me.GroupBoxReadPhoto.TabStop = False
        Me.GroupBoxReadPhoto.Text = "读取图片"
        '
        'LabelPhotoNum
        '
        Me.LabelPhotoNum.AutoSize = True
        Me.LabelPhotoNum.BackColor = System.Drawing.Color.Transparent
        Me.LabelPhotoNum.Location = New System.Drawing.Point(150, 40)
        Me.LabelPhotoNum.Name = "LabelPhotoNum"
        Me.LabelPhotoNum.Size = New System.Drawing.Size(53, 12)
        Me.LabelPhotoNum.TabIndex = 1
        Me.LabelPhotoNum.Text = "图片号："
        '
        'TextBoxPhotoNum
        '
        Me.TextBoxPhotoNum.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxPhotoNum.Location = New System.Drawing.Point(200, 35)
        Me.TextBoxPhotoNum.Name = "TextBoxPhotoNum"
        Me.TextBoxPhotoNum.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxPhotoNum.TabIndex = 2
        '
        'ClassMyTabPageLight
        '
        Me.ClassMyTabPageLight.Controls.Add(Me.NumericUpDownLight)
        Me.ClassMyTabPageLight.Controls.Add(Me.LabelLightValue)
        Me.ClassMyTabPageLight.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageLight.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageLight.Name = "ClassMyTabPageLight"
        Me.ClassMyTabPageLight.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageLight.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageLight.TabIndex = 18
        Me.ClassMyTabPageLight.Text = "调整亮度"
        Me.ClassMyTabPageLight.UseVisualStyleBackColor = True
        '
        'NumericUpDownLight
        '
        Me.NumericUpDownLight.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownLight.Location = New System.Drawing.Point(220, 35)
        Me.NumericUpDownLight.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownLight.Name = "NumericUpDownLight"
        Me.NumericUpDownLight.Size = New System.Drawing.Size(120, 21)
        Me.NumericUpDownLight.TabIndex = 3
        Me.NumericUpDownLight.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'LabelLightValue
        '
        Me.LabelLightValue.AutoSize = True
        Me.LabelLightValue.BackColor = System.Drawing.Color.Transparent
        Me.LabelLightValue.Location = New System.Drawing.Point(150, 40)
        Me.LabelLightValue.Name = "LabelLightValue"
        Me.LabelLightValue.Size = New System.Drawing.Size(65, 12)
        Me.LabelLightValue.TabIndex = 2
        Me.LabelLightValue.Text = "亮度值为："
        '
        'ClassMyTabPageContrast
        '
        Me.ClassMyTabPageContrast.Controls.Add(Me.NumericUpDownContrast)
        Me.ClassMyTabPageContrast.Controls.Add(Me.LabelContrastValue)
        Me.ClassMyTabPageContrast.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageContrast.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageContrast.Name = "ClassMyTabPageContrast"
        Me.ClassMyTabPageContrast.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageContrast.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageContrast.TabIndex = 19
        Me.ClassMyTabPageContrast.Text = "调整对比度"
        Me.ClassMyTabPageContrast.UseVisualStyleBackColor = True
        '
        'NumericUpDownContrast
        '
        Me.NumericUpDownContrast.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownContrast.Location = New System.Drawing.Point(220, 35)
        Me.NumericUpDownContrast.Maximum = New Decimal(New Integer() {127, 0, 0, 0})
        Me.NumericUpDownContrast.Name = "NumericUpDownContrast"
        Me.NumericUpDownContrast.Size = New System.Drawing.Size(120, 21)
        Me.NumericUpDownContrast.TabIndex = 3
        '
        'LabelContrastValue
        '
        Me.LabelContrastValue.AutoSize = True
        Me.LabelContrastValue.BackColor = System.Drawing.Color.Transparent
        Me.LabelContrastValue.Location = New System.Drawing.Point(150, 40)
        Me.LabelContrastValue.Name = "LabelContrastValue"
        Me.LabelContrastValue.Size = New System.Drawing.Size(77, 12)
        Me.LabelContrastValue.TabIndex = 2
        Me.LabelContrastValue.Text = "对比度值为："
        '
        'ClassMyTabPageSaturation
        '
        Me.ClassMyTabPageSaturation.Controls.Add(Me.NumericUpDownSaturation)
        Me.ClassMyTabPageSaturation.Controls.Add(Me.LabelSaturationValue)
        Me.ClassMyTabPageSaturation.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageSaturation.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageSaturation.Name = "ClassMyTabPageSaturation"
        Me.ClassMyTabPageSaturation.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageSaturation.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageSaturation.TabIndex = 20
        Me.ClassMyTabPageSaturation.Text = "调整饱和度"
        Me.ClassMyTabPageSaturation.UseVisualStyleBackColor = True
        '
        'NumericUpDownSaturation
        '
        Me.NumericUpDownSaturation.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownSaturation.Location = New System.Drawing.Point(220, 35)
        Me.NumericUpDownSaturation.Maximum = New Decimal(New Integer() {127, 0, 0, 0})
        Me.NumericUpDownSaturation.Name = "NumericUpDownSaturation"
        Me.NumericUpDownSaturation.Size = New System.Drawing.Size(120, 21)
        Me.NumericUpDownSaturation.TabIndex = 3
        Me.NumericUpDownSaturation.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'LabelSaturationValue
        '
        Me.LabelSaturationValue.AutoSize = True
        Me.LabelSaturationValue.BackColor = System.Drawing.Color.Transparent
        Me.LabelSaturationValue.Location = New System.Drawing.Point(150, 40)
        Me.LabelSaturationValue.Name = "LabelSaturationValue"
        Me.LabelSaturationValue.Size = New System.Drawing.Size(77, 12)
        Me.LabelSaturationValue.TabIndex = 2
        Me.LabelSaturationValue.Text = "饱和度值为："
        '
        'ClassMyTabPagePhotoColor
        '
        Me.ClassMyTabPagePhotoColor.Controls.Add(Me.NumericUpDownPhotoColor)
        Me.ClassMyTabPagePhotoColor.Controls.Add(Me.LabelColorValue)
        Me.ClassMyTabPagePhotoColor.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPagePhotoColor.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPagePhotoColor.Name = "ClassMyTabPagePhotoColor"
        Me.ClassMyTabPagePhotoColor.Padding = New System.Windows.Forms.Padding(3)
    End Sub

End Class
