Partial Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVehicleCtrl))
        Me.LabelNewIDNote.BackColor = System.Drawing.Color.Transparent
        Me.LabelNewIDNote.Location = New System.Drawing.Point(200, 20)
        Me.LabelNewIDNote.Name = "LabelNewIDNote"
        Me.LabelNewIDNote.Size = New System.Drawing.Size(137, 12)
        Me.LabelNewIDNote.TabIndex = 3
        Me.LabelNewIDNote.Text = "请严格按照厂家格式输入"
        Me.LabelNewID.AutoSize = true
        Me.LabelNewID.BackColor = System.Drawing.Color.Transparent
        Me.LabelNewID.Location = New System.Drawing.Point(10, 20)
        Me.LabelNewID.Name = "LabelNewID"
        Me.LabelNewID.Size = New System.Drawing.Size(77, 12)
        Me.LabelNewID.TabIndex = 1
        Me.LabelNewID.Text = "新的车台ID："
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
        Me.ClassMyTabPageModifyIP.UseVisualStyleBackColor = true
        Me.MaskedTextBoxModifyPort.Location = New System.Drawing.Point(110, 53)
        Me.MaskedTextBoxModifyPort.Margin = New System.Windows.Forms.Padding(2)
        Me.MaskedTextBoxModifyPort.Mask = "99999"
        Me.MaskedTextBoxModifyPort.Name = "MaskedTextBoxModifyPort"
        Me.MaskedTextBoxModifyPort.Size = New System.Drawing.Size(76, 21)
        Me.MaskedTextBoxModifyPort.TabIndex = 6
        Me.MaskedTextBoxModifyPort.ValidatingType = GetType(Integer)
        Me.LabelModifyPort.AutoSize = true
        Me.LabelModifyPort.BackColor = System.Drawing.Color.Transparent
        Me.LabelModifyPort.Location = New System.Drawing.Point(12, 55)
        Me.LabelModifyPort.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelModifyPort.Name = "LabelModifyPort"
        Me.LabelModifyPort.Size = New System.Drawing.Size(65, 12)
        Me.LabelModifyPort.TabIndex = 5
        Me.LabelModifyPort.Text = "新的端口："
        Me.TextBoxModifyIP.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxModifyIP.Location = New System.Drawing.Point(110, 15)
        Me.TextBoxModifyIP.Name = "TextBoxModifyIP"
        Me.TextBoxModifyIP.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxModifyIP.TabIndex = 4
        Me.LabelModifyIPNote.AutoSize = true
        Me.LabelModifyIPNote.BackColor = System.Drawing.Color.Transparent
        Me.LabelModifyIPNote.Location = New System.Drawing.Point(210, 20)
        Me.LabelModifyIPNote.Name = "LabelModifyIPNote"
        Me.LabelModifyIPNote.Size = New System.Drawing.Size(239, 12)
        Me.LabelModifyIPNote.TabIndex = 3
        Me.LabelModifyIPNote.Text = "请按照标准格式输入，如：203.000.113.010"
        Me.LabelModifyIP.AutoSize = true
        Me.LabelModifyIP.BackColor = System.Drawing.Color.Transparent
        Me.LabelModifyIP.Location = New System.Drawing.Point(10, 20)
        Me.LabelModifyIP.Name = "LabelModifyIP"
        Me.LabelModifyIP.Size = New System.Drawing.Size(101, 12)
        Me.LabelModifyIP.TabIndex = 1
        Me.LabelModifyIP.Text = "新的目的IP地址："
        Me.ClassMyTabPageCancelAlert.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageCancelAlert.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageCancelAlert.Name = "ClassMyTabPageCancelAlert"
        Me.ClassMyTabPageCancelAlert.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageCancelAlert.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageCancelAlert.TabIndex = 8
        Me.ClassMyTabPageCancelAlert.Text = "取消报警"
        Me.ClassMyTabPageCancelAlert.UseVisualStyleBackColor = true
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
        Me.ClassMyTabPageStopAlert.UseVisualStyleBackColor = true
        Me.ComboBoxLongTimeStop.FormattingEnabled = true
        Me.ComboBoxLongTimeStop.Items.AddRange(New Object() {"查询", "设置", "取消"})
        Me.ComboBoxLongTimeStop.Location = New System.Drawing.Point(331, 15)
        Me.ComboBoxLongTimeStop.Name = "ComboBoxLongTimeStop"
        Me.ComboBoxLongTimeStop.Size = New System.Drawing.Size(66, 20)
        Me.ComboBoxLongTimeStop.TabIndex = 5
        Me.ComboBoxLongTimeStop.Text = "查询"
        Me.TextBoxStopTime.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxStopTime.Location = New System.Drawing.Point(80, 15)
        Me.TextBoxStopTime.Mask = "999"
        Me.TextBoxStopTime.Name = "TextBoxStopTime"
        Me.TextBoxStopTime.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxStopTime.TabIndex = 4
        Me.TextBoxStopTime.Text = "20"
        Me.TextBoxStopTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.LabelStopAlertMemo.AutoSize = true
        Me.LabelStopAlertMemo.BackColor = System.Drawing.Color.Transparent
        Me.LabelStopAlertMemo.Location = New System.Drawing.Point(200, 20)
        Me.LabelStopAlertMemo.Name = "LabelStopAlertMemo"
        Me.LabelStopAlertMemo.Size = New System.Drawing.Size(71, 12)
        Me.LabelStopAlertMemo.TabIndex = 3
        Me.LabelStopAlertMemo.Text = "小于255分钟"
        Me.LabelStopTime.AutoSize = true
        Me.LabelStopTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelStopTime.Location = New System.Drawing.Point(10, 20)
        Me.LabelStopTime.Name = "LabelStopTime"
        Me.LabelStopTime.Size = New System.Drawing.Size(65, 12)
        Me.LabelStopTime.TabIndex = 0
        Me.LabelStopTime.Text = "超时时间："
        Me.ClassMyTabPageSleep.Controls.Add(Me.RadioButtonUnSleep)
        Me.ClassMyTabPageSleep.Controls.Add(Me.RadioButtonEnterSleep)
        Me.ClassMyTabPageSleep.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageSleep.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageSleep.Name = "ClassMyTabPageSleep"
        Me.ClassMyTabPageSleep.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageSleep.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageSleep.TabIndex = 13
        Me.ClassMyTabPageSleep.Text = "睡眠"
        Me.ClassMyTabPageSleep.UseVisualStyleBackColor = true
        Me.RadioButtonUnSleep.AutoSize = true
        Me.RadioButtonUnSleep.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonUnSleep.Location = New System.Drawing.Point(150, 60)
        Me.RadioButtonUnSleep.Name = "RadioButtonUnSleep"
        Me.RadioButtonUnSleep.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonUnSleep.TabIndex = 1
        Me.RadioButtonUnSleep.Text = "解除睡眠"
        Me.RadioButtonUnSleep.UseVisualStyleBackColor = false
        Me.RadioButtonEnterSleep.AutoSize = true
        Me.RadioButtonEnterSleep.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonEnterSleep.Checked = true
        Me.RadioButtonEnterSleep.Location = New System.Drawing.Point(150, 20)
        Me.RadioButtonEnterSleep.Name = "RadioButtonEnterSleep"
        Me.RadioButtonEnterSleep.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonEnterSleep.TabIndex = 0
        Me.RadioButtonEnterSleep.TabStop = true
        Me.RadioButtonEnterSleep.Text = "进入睡眠"
        Me.RadioButtonEnterSleep.UseVisualStyleBackColor = false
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
        Me.ClassMyTabPageListen.UseVisualStyleBackColor = true
        Me.RadioButtonTalk.AutoSize = true
        Me.RadioButtonTalk.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonTalk.Location = New System.Drawing.Point(150, 93)
        Me.RadioButtonTalk.Name = "RadioButtonTalk"
        Me.RadioButtonTalk.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonTalk.TabIndex = 6
        Me.RadioButtonTalk.TabStop = true
        Me.RadioButtonTalk.Text = "通话"
        Me.RadioButtonTalk.UseVisualStyleBackColor = false
        Me.RadioButtonBackUpCenter.AutoSize = true
        Me.RadioButtonBackUpCenter.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonBackUpCenter.Location = New System.Drawing.Point(150, 70)
        Me.RadioButtonBackUpCenter.Name = "RadioButtonBackUpCenter"
        Me.RadioButtonBackUpCenter.Size = New System.Drawing.Size(95, 16)
        Me.RadioButtonBackUpCenter.TabIndex = 5
        Me.RadioButtonBackUpCenter.TabStop = true
        Me.RadioButtonBackUpCenter.Text = "直接监听号码"
        Me.RadioButtonBackUpCenter.UseVisualStyleBackColor = false
        Me.RadioButtonSetNo.AutoSize = true
        Me.RadioButtonSetNo.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonSetNo.Location = New System.Drawing.Point(150, 47)
        Me.RadioButtonSetNo.Name = "RadioButtonSetNo"
        Me.RadioButtonSetNo.Size = New System.Drawing.Size(95, 16)
        Me.RadioButtonSetNo.TabIndex = 4
        Me.RadioButtonSetNo.Text = "设置监听号码"
        Me.RadioButtonSetNo.UseVisualStyleBackColor = false
        Me.RadioButtonQueryNo.AutoSize = true
        Me.RadioButtonQueryNo.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonQueryNo.Checked = true
        Me.RadioButtonQueryNo.Location = New System.Drawing.Point(150, 20)
        Me.RadioButtonQueryNo.Name = "RadioButtonQueryNo"
        Me.RadioButtonQueryNo.Size = New System.Drawing.Size(95, 16)
        Me.RadioButtonQueryNo.TabIndex = 3
        Me.RadioButtonQueryNo.TabStop = true
        Me.RadioButtonQueryNo.Text = "查询监听号码"
        Me.RadioButtonQueryNo.UseVisualStyleBackColor = false
        Me.MaskedTextBoxListenNo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.MaskedTextBoxListenNo.Location = New System.Drawing.Point(320, 46)
        Me.MaskedTextBoxListenNo.Name = "MaskedTextBoxListenNo"
        Me.MaskedTextBoxListenNo.Size = New System.Drawing.Size(100, 21)
        Me.MaskedTextBoxListenNo.TabIndex = 2
        Me.MaskedTextBoxListenNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.MaskedTextBoxListenNo.Visible = false
        Me.LabelListenNo.AutoSize = true
        Me.LabelListenNo.BackColor = System.Drawing.Color.Transparent
        Me.LabelListenNo.Location = New System.Drawing.Point(250, 49)
        Me.LabelListenNo.Name = "LabelListenNo"
        Me.LabelListenNo.Size = New System.Drawing.Size(65, 12)
        Me.LabelListenNo.TabIndex = 1
        Me.LabelListenNo.Text = "监听号码："
        Me.LabelListenNo.Visible = false
        Me.ClassMyTabPageReset.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageReset.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageReset.Name = "ClassMyTabPageReset"
        Me.ClassMyTabPageReset.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageReset.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageReset.TabIndex = 15
        Me.ClassMyTabPageReset.Text = "复位"
        Me.ClassMyTabPageReset.UseVisualStyleBackColor = true
        Me.ClassMyTabPageTakePhoto.Controls.Add(Me.GroupBoxTakePhoto)
        Me.ClassMyTabPageTakePhoto.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageTakePhoto.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageTakePhoto.Name = "ClassMyTabPageTakePhoto"
        Me.ClassMyTabPageTakePhoto.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageTakePhoto.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageTakePhoto.TabIndex = 16
        Me.ClassMyTabPageTakePhoto.Text = "拍摄图片"
        Me.ClassMyTabPageTakePhoto.UseVisualStyleBackColor = true
        Me.GroupBoxTakePhoto.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxTakePhoto.BackgroundImage = CType(resources.GetObject("GroupBoxTakePhoto.BackgroundImage"),System.Drawing.Image)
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
        Me.GroupBoxTakePhoto.TabStop = false
        Me.GroupBoxTakePhoto.Text = "选择图片质量"
        Me.RadioButtonBad.AutoSize = true
        Me.RadioButtonBad.Location = New System.Drawing.Point(320, 20)
        Me.RadioButtonBad.Name = "RadioButtonBad"
        Me.RadioButtonBad.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonBad.TabIndex = 3
        Me.RadioButtonBad.Text = "较差"
        Me.RadioButtonBad.UseVisualStyleBackColor = true
        Me.RadioButtonNormal.AutoSize = true
        Me.RadioButtonNormal.Location = New System.Drawing.Point(220, 20)
        Me.RadioButtonNormal.Name = "RadioButtonNormal"
        Me.RadioButtonNormal.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonNormal.TabIndex = 2
        Me.RadioButtonNormal.Text = "一般"
        Me.RadioButtonNormal.UseVisualStyleBackColor = true
        Me.RadioButtonBetter.AutoSize = true
        Me.RadioButtonBetter.Checked = true
        Me.RadioButtonBetter.Location = New System.Drawing.Point(120, 20)
        Me.RadioButtonBetter.Name = "RadioButtonBetter"
        Me.RadioButtonBetter.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonBetter.TabIndex = 1
        Me.RadioButtonBetter.TabStop = true
        Me.RadioButtonBetter.Text = "较好"
        Me.RadioButtonBetter.UseVisualStyleBackColor = true
        Me.RadioButtonBest.AutoSize = true
        Me.RadioButtonBest.Location = New System.Drawing.Point(10, 20)
        Me.RadioButtonBest.Name = "RadioButtonBest"
        Me.RadioButtonBest.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonBest.TabIndex = 0
        Me.RadioButtonBest.Text = "最好"
        Me.RadioButtonBest.UseVisualStyleBackColor = true
        Me.ClassMyTabPageReadPhoto.Controls.Add(Me.GroupBoxReadPhoto)
        Me.ClassMyTabPageReadPhoto.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageReadPhoto.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageReadPhoto.Name = "ClassMyTabPageReadPhoto"
        Me.ClassMyTabPageReadPhoto.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageReadPhoto.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageReadPhoto.TabIndex = 17
        Me.ClassMyTabPageReadPhoto.Text = "读取图片"
        Me.ClassMyTabPageReadPhoto.UseVisualStyleBackColor = true
        Me.GroupBoxReadPhoto.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxReadPhoto.BackgroundImage = CType(resources.GetObject("GroupBoxReadPhoto.BackgroundImage"),System.Drawing.Image)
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
        Me.GroupBoxReadPhoto.TabStop = false
        Me.GroupBoxReadPhoto.Text = "读取图片"
        Me.LabelPhotoNum.AutoSize = true
        Me.LabelPhotoNum.BackColor = System.Drawing.Color.Transparent
        Me.LabelPhotoNum.Location = New System.Drawing.Point(150, 40)
        Me.LabelPhotoNum.Name = "LabelPhotoNum"
        Me.LabelPhotoNum.Size = New System.Drawing.Size(53, 12)
        Me.LabelPhotoNum.TabIndex = 1
        Me.LabelPhotoNum.Text = "图片号："
        Me.TextBoxPhotoNum.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxPhotoNum.Location = New System.Drawing.Point(200, 35)
        Me.TextBoxPhotoNum.Name = "TextBoxPhotoNum"
        Me.TextBoxPhotoNum.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxPhotoNum.TabIndex = 2
        Me.ClassMyTabPageLight.Controls.Add(Me.NumericUpDownLight)
        Me.ClassMyTabPageLight.Controls.Add(Me.LabelLightValue)
        Me.ClassMyTabPageLight.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageLight.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageLight.Name = "ClassMyTabPageLight"
        Me.ClassMyTabPageLight.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageLight.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageLight.TabIndex = 18
        Me.ClassMyTabPageLight.Text = "调整亮度"
        Me.ClassMyTabPageLight.UseVisualStyleBackColor = true
        Me.NumericUpDownLight.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownLight.Location = New System.Drawing.Point(220, 35)
        Me.NumericUpDownLight.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownLight.Name = "NumericUpDownLight"
        Me.NumericUpDownLight.Size = New System.Drawing.Size(120, 21)
        Me.NumericUpDownLight.TabIndex = 3
        Me.NumericUpDownLight.Value = New Decimal(New Integer() {100, 0, 0, 0})
        Me.LabelLightValue.AutoSize = true
        Me.LabelLightValue.BackColor = System.Drawing.Color.Transparent
        Me.LabelLightValue.Location = New System.Drawing.Point(150, 40)
        Me.LabelLightValue.Name = "LabelLightValue"
        Me.LabelLightValue.Size = New System.Drawing.Size(65, 12)
        Me.LabelLightValue.TabIndex = 2
        Me.LabelLightValue.Text = "亮度值为："
        Me.ClassMyTabPageContrast.Controls.Add(Me.NumericUpDownContrast)
        Me.ClassMyTabPageContrast.Controls.Add(Me.LabelContrastValue)
        Me.ClassMyTabPageContrast.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageContrast.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageContrast.Name = "ClassMyTabPageContrast"
        Me.ClassMyTabPageContrast.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageContrast.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageContrast.TabIndex = 19
        Me.ClassMyTabPageContrast.Text = "调整对比度"
        Me.ClassMyTabPageContrast.UseVisualStyleBackColor = true
        Me.NumericUpDownContrast.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownContrast.Location = New System.Drawing.Point(220, 35)
        Me.NumericUpDownContrast.Maximum = New Decimal(New Integer() {127, 0, 0, 0})
        Me.NumericUpDownContrast.Name = "NumericUpDownContrast"
        Me.NumericUpDownContrast.Size = New System.Drawing.Size(120, 21)
        Me.NumericUpDownContrast.TabIndex = 3
        Me.LabelContrastValue.AutoSize = true
        Me.LabelContrastValue.BackColor = System.Drawing.Color.Transparent
        Me.LabelContrastValue.Location = New System.Drawing.Point(150, 40)
        Me.LabelContrastValue.Name = "LabelContrastValue"
        Me.LabelContrastValue.Size = New System.Drawing.Size(77, 12)
        Me.LabelContrastValue.TabIndex = 2
        Me.LabelContrastValue.Text = "对比度值为："
        Me.ClassMyTabPageSaturation.Controls.Add(Me.NumericUpDownSaturation)
        Me.ClassMyTabPageSaturation.Controls.Add(Me.LabelSaturationValue)
        Me.ClassMyTabPageSaturation.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageSaturation.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageSaturation.Name = "ClassMyTabPageSaturation"
        Me.ClassMyTabPageSaturation.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageSaturation.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageSaturation.TabIndex = 20
        Me.ClassMyTabPageSaturation.Text = "调整饱和度"
        Me.ClassMyTabPageSaturation.UseVisualStyleBackColor = true
        Me.NumericUpDownSaturation.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownSaturation.Location = New System.Drawing.Point(220, 35)
        Me.NumericUpDownSaturation.Maximum = New Decimal(New Integer() {127, 0, 0, 0})
        Me.NumericUpDownSaturation.Name = "NumericUpDownSaturation"
        Me.NumericUpDownSaturation.Size = New System.Drawing.Size(120, 21)
        Me.NumericUpDownSaturation.TabIndex = 3
        Me.NumericUpDownSaturation.Value = New Decimal(New Integer() {50, 0, 0, 0})
        Me.LabelSaturationValue.AutoSize = true
        Me.LabelSaturationValue.BackColor = System.Drawing.Color.Transparent
        Me.LabelSaturationValue.Location = New System.Drawing.Point(150, 40)
        Me.LabelSaturationValue.Name = "LabelSaturationValue"
        Me.LabelSaturationValue.Size = New System.Drawing.Size(77, 12)
        Me.LabelSaturationValue.TabIndex = 2
        Me.LabelSaturationValue.Text = "饱和度值为："
        Me.ClassMyTabPagePhotoColor.Controls.Add(Me.NumericUpDownPhotoColor)
        Me.ClassMyTabPagePhotoColor.Controls.Add(Me.LabelColorValue)
        Me.ClassMyTabPagePhotoColor.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPagePhotoColor.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPagePhotoColor.Name = "ClassMyTabPagePhotoColor"
        Me.ClassMyTabPagePhotoColor.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPagePhotoColor.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPagePhotoColor.TabIndex = 21
        Me.ClassMyTabPagePhotoColor.Text = "色度"
        Me.ClassMyTabPagePhotoColor.UseVisualStyleBackColor = true
        Me.NumericUpDownPhotoColor.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownPhotoColor.Location = New System.Drawing.Point(220, 35)
        Me.NumericUpDownPhotoColor.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownPhotoColor.Name = "NumericUpDownPhotoColor"
        Me.NumericUpDownPhotoColor.Size = New System.Drawing.Size(120, 21)
        Me.NumericUpDownPhotoColor.TabIndex = 3
        Me.LabelColorValue.AutoSize = true
        Me.LabelColorValue.BackColor = System.Drawing.Color.Transparent
        Me.LabelColorValue.Location = New System.Drawing.Point(150, 40)
        Me.LabelColorValue.Name = "LabelColorValue"
        Me.LabelColorValue.Size = New System.Drawing.Size(65, 12)
        Me.LabelColorValue.TabIndex = 2
        Me.LabelColorValue.Text = "色度值为："
        Me.ClassMyTabPagePhotoTest.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPagePhotoTest.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPagePhotoTest.Name = "ClassMyTabPagePhotoTest"
        Me.ClassMyTabPagePhotoTest.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPagePhotoTest.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPagePhotoTest.TabIndex = 22
        Me.ClassMyTabPagePhotoTest.Text = "图像测试"
        Me.ClassMyTabPagePhotoTest.UseVisualStyleBackColor = true
        Me.ClassMyTabPagePosition.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPagePosition.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPagePosition.Name = "ClassMyTabPagePosition"
        Me.ClassMyTabPagePosition.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPagePosition.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPagePosition.TabIndex = 23
        Me.ClassMyTabPagePosition.Text = "点名"
        Me.ClassMyTabPagePosition.UseVisualStyleBackColor = true
        Me.ClassMyTabPageCompressMode.Controls.Add(Me.GroupBoxCompress)
        Me.ClassMyTabPageCompressMode.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageCompressMode.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageCompressMode.Name = "ClassMyTabPageCompressMode"
        Me.ClassMyTabPageCompressMode.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageCompressMode.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageCompressMode.TabIndex = 24
        Me.ClassMyTabPageCompressMode.Text = "压缩方式"
        Me.ClassMyTabPageCompressMode.UseVisualStyleBackColor = true
        Me.GroupBoxCompress.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxCompress.BackgroundImage = CType(resources.GetObject("GroupBoxCompress.BackgroundImage"),System.Drawing.Image)
        Me.GroupBoxCompress.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxCompress.Controls.Add(Me.RadioButtonNonPress)
        Me.GroupBoxCompress.Controls.Add(Me.RadioButtonPress)
        Me.GroupBoxCompress.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxCompress.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxCompress.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxCompress.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxCompress.Name = "GroupBoxCompress"
        Me.GroupBoxCompress.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxCompress.Size = New System.Drawing.Size(468, 100)
        Me.GroupBoxCompress.TabIndex = 3
        Me.GroupBoxCompress.TabStop = false
        Me.GroupBoxCompress.Text = "数据压缩方式"
        Me.RadioButtonNonPress.AutoSize = true
        Me.RadioButtonNonPress.Checked = true
        Me.RadioButtonNonPress.Location = New System.Drawing.Point(100, 40)
        Me.RadioButtonNonPress.Name = "RadioButtonNonPress"
        Me.RadioButtonNonPress.Size = New System.Drawing.Size(59, 16)
        Me.RadioButtonNonPress.TabIndex = 0
        Me.RadioButtonNonPress.TabStop = true
        Me.RadioButtonNonPress.Text = "非压缩"
        Me.RadioButtonNonPress.UseVisualStyleBackColor = true
        Me.RadioButtonPress.AutoSize = true
        Me.RadioButtonPress.Location = New System.Drawing.Point(250, 40)
        Me.RadioButtonPress.Name = "RadioButtonPress"
        Me.RadioButtonPress.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonPress.TabIndex = 1
        Me.RadioButtonPress.Text = "压缩"
        Me.RadioButtonPress.UseVisualStyleBackColor = true
        Me.ClassMyTabPageMsg.Controls.Add(Me.GroupBoxTouChuan)
        Me.ClassMyTabPageMsg.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageMsg.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageMsg.Name = "ClassMyTabPageMsg"
        Me.ClassMyTabPageMsg.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageMsg.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageMsg.TabIndex = 25
        Me.ClassMyTabPageMsg.Text = "短信透传"
        Me.ClassMyTabPageMsg.UseVisualStyleBackColor = true
        Me.GroupBoxTouChuan.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxTouChuan.BackgroundImage = CType(resources.GetObject("GroupBoxTouChuan.BackgroundImage"),System.Drawing.Image)
        Me.GroupBoxTouChuan.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxTouChuan.Controls.Add(Me.RadioButtonOpenMsg)
        Me.GroupBoxTouChuan.Controls.Add(Me.RadioButtonCloseMsg)
        Me.GroupBoxTouChuan.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxTouChuan.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxTouChuan.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxTouChuan.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxTouChuan.Name = "GroupBoxTouChuan"
        Me.GroupBoxTouChuan.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxTouChuan.Size = New System.Drawing.Size(468, 100)
        Me.GroupBoxTouChuan.TabIndex = 3
        Me.GroupBoxTouChuan.TabStop = false
        Me.GroupBoxTouChuan.Text = "短信透传"
        Me.RadioButtonOpenMsg.AutoSize = true
        Me.RadioButtonOpenMsg.Checked = true
        Me.RadioButtonOpenMsg.Location = New System.Drawing.Point(100, 40)
        Me.RadioButtonOpenMsg.Name = "RadioButtonOpenMsg"
        Me.RadioButtonOpenMsg.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonOpenMsg.TabIndex = 1
        Me.RadioButtonOpenMsg.TabStop = true
        Me.RadioButtonOpenMsg.Text = "打开"
        Me.RadioButtonOpenMsg.UseVisualStyleBackColor = true
        Me.RadioButtonCloseMsg.AutoSize = true
        Me.RadioButtonCloseMsg.Location = New System.Drawing.Point(250, 40)
        Me.RadioButtonCloseMsg.Name = "RadioButtonCloseMsg"
        Me.RadioButtonCloseMsg.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonCloseMsg.TabIndex = 2
        Me.RadioButtonCloseMsg.TabStop = true
        Me.RadioButtonCloseMsg.Text = "关闭"
        Me.RadioButtonCloseMsg.UseVisualStyleBackColor = true
        Me.ClassMyTabPageAutoTake.Controls.Add(Me.GroupBoxAutoPhoto)
        Me.ClassMyTabPageAutoTake.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageAutoTake.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageAutoTake.Name = "ClassMyTabPageAutoTake"
        Me.ClassMyTabPageAutoTake.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageAutoTake.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageAutoTake.TabIndex = 26
        Me.ClassMyTabPageAutoTake.Text = "自动拍摄"
        Me.ClassMyTabPageAutoTake.UseVisualStyleBackColor = true
        Me.GroupBoxAutoPhoto.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxAutoPhoto.BackgroundImage = CType(resources.GetObject("GroupBoxAutoPhoto.BackgroundImage"),System.Drawing.Image)
        Me.GroupBoxAutoPhoto.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxAutoPhoto.Controls.Add(Me.GroupBoxAutoTakeSel)
        Me.GroupBoxAutoPhoto.Controls.Add(Me.RadioButtonAutoTakeAsk)
        Me.GroupBoxAutoPhoto.Controls.Add(Me.RadioButtonAutoTakeEnd)
        Me.GroupBoxAutoPhoto.Controls.Add(Me.RadioButtonAutoTakeStart)
        Me.GroupBoxAutoPhoto.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxAutoPhoto.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxAutoPhoto.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxAutoPhoto.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxAutoPhoto.Name = "GroupBoxAutoPhoto"
        Me.GroupBoxAutoPhoto.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxAutoPhoto.Size = New System.Drawing.Size(468, 100)
        Me.GroupBoxAutoPhoto.TabIndex = 5
        Me.GroupBoxAutoPhoto.TabStop = false
        Me.GroupBoxAutoPhoto.Text = "自动拍照"
        Me.GroupBoxAutoTakeSel.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxAutoTakeSel.BackgroundImage = CType(resources.GetObject("GroupBoxAutoTakeSel.BackgroundImage"),System.Drawing.Image)
        Me.GroupBoxAutoTakeSel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxAutoTakeSel.Controls.Add(Me.LabelAutoTakeInterval)
        Me.GroupBoxAutoTakeSel.Controls.Add(Me.LabelAutoStartEnd)
        Me.GroupBoxAutoTakeSel.Controls.Add(Me.LabelAutoTakeStart)
        Me.GroupBoxAutoTakeSel.Controls.Add(Me.TextBoxAutoTakeInterval)
        Me.GroupBoxAutoTakeSel.Controls.Add(Me.DateTimePickerAutoTakeEnd)
        Me.GroupBoxAutoTakeSel.Controls.Add(Me.DateTimePickerAutoTakeStart)
        Me.GroupBoxAutoTakeSel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBoxAutoTakeSel.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxAutoTakeSel.Location = New System.Drawing.Point(0, 52)
        Me.GroupBoxAutoTakeSel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxAutoTakeSel.Name = "GroupBoxAutoTakeSel"
        Me.GroupBoxAutoTakeSel.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxAutoTakeSel.Size = New System.Drawing.Size(468, 45)
        Me.GroupBoxAutoTakeSel.TabIndex = 4
        Me.GroupBoxAutoTakeSel.TabStop = false
        Me.GroupBoxAutoTakeSel.Text = "选择开始时间与结束时间，并设置自动拍摄间隔"
        Me.GroupBoxAutoTakeSel.Visible = false
        Me.LabelAutoTakeInterval.AutoSize = true
        Me.LabelAutoTakeInterval.BackColor = System.Drawing.Color.Transparent
        Me.LabelAutoTakeInterval.Location = New System.Drawing.Point(286, 24)
        Me.LabelAutoTakeInterval.Name = "LabelAutoTakeInterval"
        Me.LabelAutoTakeInterval.Size = New System.Drawing.Size(65, 12)
        Me.LabelAutoTakeInterval.TabIndex = 5
        Me.LabelAutoTakeInterval.Text = "间隔（秒）"
        Me.LabelAutoStartEnd.AutoSize = true
        Me.LabelAutoStartEnd.BackColor = System.Drawing.Color.Transparent
        Me.LabelAutoStartEnd.Location = New System.Drawing.Point(143, 24)
        Me.LabelAutoStartEnd.Name = "LabelAutoStartEnd"
        Me.LabelAutoStartEnd.Size = New System.Drawing.Size(53, 12)
        Me.LabelAutoStartEnd.TabIndex = 4
        Me.LabelAutoStartEnd.Text = "结束时间"
        Me.LabelAutoTakeStart.AutoSize = true
        Me.LabelAutoTakeStart.BackColor = System.Drawing.Color.Transparent
        Me.LabelAutoTakeStart.Location = New System.Drawing.Point(3, 24)
        Me.LabelAutoTakeStart.Name = "LabelAutoTakeStart"
        Me.LabelAutoTakeStart.Size = New System.Drawing.Size(53, 12)
        Me.LabelAutoTakeStart.TabIndex = 3
        Me.LabelAutoTakeStart.Text = "开始时间"
        Me.TextBoxAutoTakeInterval.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxAutoTakeInterval.Location = New System.Drawing.Point(350, 19)
        Me.TextBoxAutoTakeInterval.Name = "TextBoxAutoTakeInterval"
        Me.TextBoxAutoTakeInterval.Size = New System.Drawing.Size(60, 21)
        Me.TextBoxAutoTakeInterval.TabIndex = 2
        Me.TextBoxAutoTakeInterval.Text = "180"
        Me.DateTimePickerAutoTakeEnd.CustomFormat = "HH:mm"
        Me.DateTimePickerAutoTakeEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerAutoTakeEnd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DateTimePickerAutoTakeEnd.Location = New System.Drawing.Point(202, 19)
        Me.DateTimePickerAutoTakeEnd.Name = "DateTimePickerAutoTakeEnd"
        Me.DateTimePickerAutoTakeEnd.ShowUpDown = true
        Me.DateTimePickerAutoTakeEnd.Size = New System.Drawing.Size(81, 21)
        Me.DateTimePickerAutoTakeEnd.TabIndex = 1
        Me.DateTimePickerAutoTakeStart.CustomFormat = "HH:mm"
        Me.DateTimePickerAutoTakeStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerAutoTakeStart.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DateTimePickerAutoTakeStart.Location = New System.Drawing.Point(62, 19)
        Me.DateTimePickerAutoTakeStart.Name = "DateTimePickerAutoTakeStart"
        Me.DateTimePickerAutoTakeStart.ShowUpDown = true
        Me.DateTimePickerAutoTakeStart.Size = New System.Drawing.Size(75, 21)
        Me.DateTimePickerAutoTakeStart.TabIndex = 0
        Me.RadioButtonAutoTakeAsk.AutoSize = true
        Me.RadioButtonAutoTakeAsk.Checked = true
        Me.RadioButtonAutoTakeAsk.Location = New System.Drawing.Point(40, 20)
        Me.RadioButtonAutoTakeAsk.Name = "RadioButtonAutoTakeAsk"
        Me.RadioButtonAutoTakeAsk.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonAutoTakeAsk.TabIndex = 0
        Me.RadioButtonAutoTakeAsk.TabStop = true
        Me.RadioButtonAutoTakeAsk.Text = "查询"
        Me.RadioButtonAutoTakeAsk.UseVisualStyleBackColor = true
        Me.RadioButtonAutoTakeEnd.AutoSize = true
        Me.RadioButtonAutoTakeEnd.Location = New System.Drawing.Point(240, 20)
        Me.RadioButtonAutoTakeEnd.Name = "RadioButtonAutoTakeEnd"
        Me.RadioButtonAutoTakeEnd.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonAutoTakeEnd.TabIndex = 2
        Me.RadioButtonAutoTakeEnd.Text = "停止"
        Me.RadioButtonAutoTakeEnd.UseVisualStyleBackColor = true
        Me.RadioButtonAutoTakeStart.AutoSize = true
        Me.RadioButtonAutoTakeStart.Location = New System.Drawing.Point(140, 20)
        Me.RadioButtonAutoTakeStart.Name = "RadioButtonAutoTakeStart"
        Me.RadioButtonAutoTakeStart.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonAutoTakeStart.TabIndex = 1
        Me.RadioButtonAutoTakeStart.Text = "开始"
        Me.RadioButtonAutoTakeStart.UseVisualStyleBackColor = true
        Me.ClassMyTabPageTTS.Controls.Add(Me.TextBoxTTS)
        Me.ClassMyTabPageTTS.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageTTS.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageTTS.Name = "ClassMyTabPageTTS"
        Me.ClassMyTabPageTTS.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageTTS.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageTTS.TabIndex = 27
        Me.ClassMyTabPageTTS.Text = "语音播报"
        Me.ClassMyTabPageTTS.UseVisualStyleBackColor = true
        Me.TextBoxTTS.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBoxTTS.Location = New System.Drawing.Point(3, 3)
        Me.TextBoxTTS.Multiline = true
        Me.TextBoxTTS.Name = "TextBoxTTS"
        Me.TextBoxTTS.Size = New System.Drawing.Size(468, 91)
        Me.TextBoxTTS.TabIndex = 1
        Me.ClassMyTabPageACCAlert.Controls.Add(Me.GroupBoxACCAlert)
        Me.ClassMyTabPageACCAlert.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageACCAlert.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageACCAlert.Name = "ClassMyTabPageACCAlert"
        Me.ClassMyTabPageACCAlert.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageACCAlert.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageACCAlert.TabIndex = 28
        Me.ClassMyTabPageACCAlert.Text = "点/熄火报警"
        Me.ClassMyTabPageACCAlert.UseVisualStyleBackColor = true
        Me.GroupBoxACCAlert.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxACCAlert.BackgroundImage = CType(resources.GetObject("GroupBoxACCAlert.BackgroundImage"),System.Drawing.Image)
        Me.GroupBoxACCAlert.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxACCAlert.Controls.Add(Me.RadioButtonACCAlertClose)
        Me.GroupBoxACCAlert.Controls.Add(Me.RadioButtonACCAlertOpen)
        Me.GroupBoxACCAlert.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxACCAlert.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxACCAlert.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxACCAlert.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxACCAlert.Name = "GroupBoxACCAlert"
        Me.GroupBoxACCAlert.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxACCAlert.Size = New System.Drawing.Size(468, 102)
        Me.GroupBoxACCAlert.TabIndex = 1
        Me.GroupBoxACCAlert.TabStop = false
        Me.GroupBoxACCAlert.Text = "选项"
        Me.RadioButtonACCAlertClose.AutoSize = true
        Me.RadioButtonACCAlertClose.Location = New System.Drawing.Point(239, 32)
        Me.RadioButtonACCAlertClose.Name = "RadioButtonACCAlertClose"
        Me.RadioButtonACCAlertClose.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonACCAlertClose.TabIndex = 1
        Me.RadioButtonACCAlertClose.Text = "关闭"
        Me.RadioButtonACCAlertClose.UseVisualStyleBackColor = true
        Me.RadioButtonACCAlertOpen.AutoSize = true
        Me.RadioButtonACCAlertOpen.Checked = true
        Me.RadioButtonACCAlertOpen.Location = New System.Drawing.Point(103, 32)
        Me.RadioButtonACCAlertOpen.Name = "RadioButtonACCAlertOpen"
        Me.RadioButtonACCAlertOpen.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonACCAlertOpen.TabIndex = 0
        Me.RadioButtonACCAlertOpen.TabStop = true
        Me.RadioButtonACCAlertOpen.Text = "打开"
        Me.RadioButtonACCAlertOpen.UseVisualStyleBackColor = true
        Me.ClassMyTabPageTransMode.Controls.Add(Me.GroupBoxTransMode)
        Me.ClassMyTabPageTransMode.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageTransMode.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageTransMode.Name = "ClassMyTabPageTransMode"
        Me.ClassMyTabPageTransMode.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageTransMode.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageTransMode.TabIndex = 29
        Me.ClassMyTabPageTransMode.Text = "传输模式"
        Me.ClassMyTabPageTransMode.UseVisualStyleBackColor = true
        Me.GroupBoxTransMode.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxTransMode.BackgroundImage = CType(resources.GetObject("GroupBoxTransMode.BackgroundImage"),System.Drawing.Image)
        Me.GroupBoxTransMode.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxTransMode.Controls.Add(Me.LabelTransMode)
        Me.GroupBoxTransMode.Controls.Add(Me.ComboBoxTransMode)
        Me.GroupBoxTransMode.Controls.Add(Me.LabelDevModel)
        Me.GroupBoxTransMode.Controls.Add(Me.NumericUpDownModeSelect)
        Me.GroupBoxTransMode.Dock = System.Windows.Forms.DockStyle.Top
    End Sub
End Class
