Partial Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVehicleCtrl))
        '
        'ClassMyTabPagePhotoColor
        '
        Me.ClassMyTabPagePhotoColor.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPagePhotoColor.TabIndex = 21
        Me.ClassMyTabPagePhotoColor.Text = "色度"
        Me.ClassMyTabPagePhotoColor.UseVisualStyleBackColor = True
        '
        'NumericUpDownPhotoColor
        '
        Me.NumericUpDownPhotoColor.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownPhotoColor.Location = New System.Drawing.Point(220, 35)
        Me.NumericUpDownPhotoColor.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownPhotoColor.Name = "NumericUpDownPhotoColor"
        Me.NumericUpDownPhotoColor.Size = New System.Drawing.Size(120, 21)
        Me.NumericUpDownPhotoColor.TabIndex = 3
        '
        'LabelColorValue
        '
        Me.LabelColorValue.AutoSize = True
        Me.LabelColorValue.BackColor = System.Drawing.Color.Transparent
        Me.LabelColorValue.Location = New System.Drawing.Point(150, 40)
        Me.LabelColorValue.Name = "LabelColorValue"
        Me.LabelColorValue.Size = New System.Drawing.Size(65, 12)
        Me.LabelColorValue.TabIndex = 2
        Me.LabelColorValue.Text = "色度值为："
        '
        'ClassMyTabPagePhotoTest
        '
        Me.ClassMyTabPagePhotoTest.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPagePhotoTest.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPagePhotoTest.Name = "ClassMyTabPagePhotoTest"
        Me.ClassMyTabPagePhotoTest.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPagePhotoTest.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPagePhotoTest.TabIndex = 22
        Me.ClassMyTabPagePhotoTest.Text = "图像测试"
        Me.ClassMyTabPagePhotoTest.UseVisualStyleBackColor = True
        '
        'ClassMyTabPagePosition
        '
        Me.ClassMyTabPagePosition.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPagePosition.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPagePosition.Name = "ClassMyTabPagePosition"
        Me.ClassMyTabPagePosition.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPagePosition.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPagePosition.TabIndex = 23
        Me.ClassMyTabPagePosition.Text = "点名"
        Me.ClassMyTabPagePosition.UseVisualStyleBackColor = True
        '
        'ClassMyTabPageCompressMode
        '
        Me.ClassMyTabPageCompressMode.Controls.Add(Me.GroupBoxCompress)
        Me.ClassMyTabPageCompressMode.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageCompressMode.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageCompressMode.Name = "ClassMyTabPageCompressMode"
        Me.ClassMyTabPageCompressMode.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageCompressMode.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageCompressMode.TabIndex = 24
        Me.ClassMyTabPageCompressMode.Text = "压缩方式"
        Me.ClassMyTabPageCompressMode.UseVisualStyleBackColor = True
        '
        'GroupBoxCompress
        '
        Me.GroupBoxCompress.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxCompress.BackgroundImage = CType(resources.GetObject("GroupBoxCompress.BackgroundImage"), System.Drawing.Image)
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
        Me.GroupBoxCompress.TabStop = False
        Me.GroupBoxCompress.Text = "数据压缩方式"
        '
        'RadioButtonNonPress
        '
        Me.RadioButtonNonPress.AutoSize = True
        Me.RadioButtonNonPress.Checked = True
        Me.RadioButtonNonPress.Location = New System.Drawing.Point(100, 40)
        Me.RadioButtonNonPress.Name = "RadioButtonNonPress"
        Me.RadioButtonNonPress.Size = New System.Drawing.Size(59, 16)
        Me.RadioButtonNonPress.TabIndex = 0
        Me.RadioButtonNonPress.TabStop = True
        Me.RadioButtonNonPress.Text = "非压缩"
        Me.RadioButtonNonPress.UseVisualStyleBackColor = True
        '
        'RadioButtonPress
        '
        Me.RadioButtonPress.AutoSize = True
        Me.RadioButtonPress.Location = New System.Drawing.Point(250, 40)
        Me.RadioButtonPress.Name = "RadioButtonPress"
        Me.RadioButtonPress.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonPress.TabIndex = 1
        Me.RadioButtonPress.Text = "压缩"
        Me.RadioButtonPress.UseVisualStyleBackColor = True
        '
        'ClassMyTabPageMsg
        '
        Me.ClassMyTabPageMsg.Controls.Add(Me.GroupBoxTouChuan)
        Me.ClassMyTabPageMsg.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageMsg.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageMsg.Name = "ClassMyTabPageMsg"
        Me.ClassMyTabPageMsg.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageMsg.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageMsg.TabIndex = 25
        Me.ClassMyTabPageMsg.Text = "短信透传"
        Me.ClassMyTabPageMsg.UseVisualStyleBackColor = True
        '
        'GroupBoxTouChuan
        '
        Me.GroupBoxTouChuan.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxTouChuan.BackgroundImage = CType(resources.GetObject("GroupBoxTouChuan.BackgroundImage"), System.Drawing.Image)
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
        Me.GroupBoxTouChuan.TabStop = False
        Me.GroupBoxTouChuan.Text = "短信透传"
        '
        'RadioButtonOpenMsg
        '
        Me.RadioButtonOpenMsg.AutoSize = True
        Me.RadioButtonOpenMsg.Checked = True
        Me.RadioButtonOpenMsg.Location = New System.Drawing.Point(100, 40)
        Me.RadioButtonOpenMsg.Name = "RadioButtonOpenMsg"
        Me.RadioButtonOpenMsg.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonOpenMsg.TabIndex = 1
        Me.RadioButtonOpenMsg.TabStop = True
        Me.RadioButtonOpenMsg.Text = "打开"
        Me.RadioButtonOpenMsg.UseVisualStyleBackColor = True
        '
        'RadioButtonCloseMsg
        '
        Me.RadioButtonCloseMsg.AutoSize = True
        Me.RadioButtonCloseMsg.Location = New System.Drawing.Point(250, 40)
        Me.RadioButtonCloseMsg.Name = "RadioButtonCloseMsg"
        Me.RadioButtonCloseMsg.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonCloseMsg.TabIndex = 2
        Me.RadioButtonCloseMsg.TabStop = True
        Me.RadioButtonCloseMsg.Text = "关闭"
        Me.RadioButtonCloseMsg.UseVisualStyleBackColor = True
        '
        'ClassMyTabPageAutoTake
        '
        Me.ClassMyTabPageAutoTake.Controls.Add(Me.GroupBoxAutoPhoto)
        Me.ClassMyTabPageAutoTake.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageAutoTake.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageAutoTake.Name = "ClassMyTabPageAutoTake"
        Me.ClassMyTabPageAutoTake.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageAutoTake.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageAutoTake.TabIndex = 26
        Me.ClassMyTabPageAutoTake.Text = "自动拍摄"
        Me.ClassMyTabPageAutoTake.UseVisualStyleBackColor = True
        '
        'GroupBoxAutoPhoto
        '
        Me.GroupBoxAutoPhoto.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxAutoPhoto.BackgroundImage = CType(resources.GetObject("GroupBoxAutoPhoto.BackgroundImage"), System.Drawing.Image)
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
        Me.GroupBoxAutoPhoto.TabStop = False
        Me.GroupBoxAutoPhoto.Text = "自动拍照"
        '
        'GroupBoxAutoTakeSel
        '
        Me.GroupBoxAutoTakeSel.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxAutoTakeSel.BackgroundImage = CType(resources.GetObject("GroupBoxAutoTakeSel.BackgroundImage"), System.Drawing.Image)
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
        Me.GroupBoxAutoTakeSel.TabStop = False
        Me.GroupBoxAutoTakeSel.Text = "选择开始时间与结束时间，并设置自动拍摄间隔"
        Me.GroupBoxAutoTakeSel.Visible = False
        '
        'LabelAutoTakeInterval
        '
        Me.LabelAutoTakeInterval.AutoSize = True
        Me.LabelAutoTakeInterval.BackColor = System.Drawing.Color.Transparent
        Me.LabelAutoTakeInterval.Location = New System.Drawing.Point(286, 24)
        Me.LabelAutoTakeInterval.Name = "LabelAutoTakeInterval"
        Me.LabelAutoTakeInterval.Size = New System.Drawing.Size(65, 12)
        Me.LabelAutoTakeInterval.TabIndex = 5
        Me.LabelAutoTakeInterval.Text = "间隔（秒）"
        '
        'LabelAutoStartEnd
        '
        Me.LabelAutoStartEnd.AutoSize = True
        Me.LabelAutoStartEnd.BackColor = System.Drawing.Color.Transparent
        Me.LabelAutoStartEnd.Location = New System.Drawing.Point(143, 24)
        Me.LabelAutoStartEnd.Name = "LabelAutoStartEnd"
        Me.LabelAutoStartEnd.Size = New System.Drawing.Size(53, 12)
        Me.LabelAutoStartEnd.TabIndex = 4
        Me.LabelAutoStartEnd.Text = "结束时间"
        '
        'LabelAutoTakeStart
        '
        Me.LabelAutoTakeStart.AutoSize = True
        Me.LabelAutoTakeStart.BackColor = System.Drawing.Color.Transparent
        Me.LabelAutoTakeStart.Location = New System.Drawing.Point(3, 24)
        Me.LabelAutoTakeStart.Name = "LabelAutoTakeStart"
        Me.LabelAutoTakeStart.Size = New System.Drawing.Size(53, 12)
        Me.LabelAutoTakeStart.TabIndex = 3
        Me.LabelAutoTakeStart.Text = "开始时间"
        '
        'TextBoxAutoTakeInterval
        '
        Me.TextBoxAutoTakeInterval.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxAutoTakeInterval.Location = New System.Drawing.Point(350, 19)
        Me.TextBoxAutoTakeInterval.Name = "TextBoxAutoTakeInterval"
        Me.TextBoxAutoTakeInterval.Size = New System.Drawing.Size(60, 21)
        Me.TextBoxAutoTakeInterval.TabIndex = 2
        Me.TextBoxAutoTakeInterval.Text = "180"
        '
        'DateTimePickerAutoTakeEnd
        '
        Me.DateTimePickerAutoTakeEnd.CustomFormat = "HH:mm"
        Me.DateTimePickerAutoTakeEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerAutoTakeEnd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DateTimePickerAutoTakeEnd.Location = New System.Drawing.Point(202, 19)
        Me.DateTimePickerAutoTakeEnd.Name = "DateTimePickerAutoTakeEnd"
        Me.DateTimePickerAutoTakeEnd.ShowUpDown = True
        Me.DateTimePickerAutoTakeEnd.Size = New System.Drawing.Size(81, 21)
        Me.DateTimePickerAutoTakeEnd.TabIndex = 1
        '
        'DateTimePickerAutoTakeStart
        '
        Me.DateTimePickerAutoTakeStart.CustomFormat = "HH:mm"
        Me.DateTimePickerAutoTakeStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerAutoTakeStart.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DateTimePickerAutoTakeStart.Location = New System.Drawing.Point(62, 19)
        Me.DateTimePickerAutoTakeStart.Name = "DateTimePickerAutoTakeStart"
        Me.DateTimePickerAutoTakeStart.ShowUpDown = True
        Me.DateTimePickerAutoTakeStart.Size = New System.Drawing.Size(75, 21)
        Me.DateTimePickerAutoTakeStart.TabIndex = 0
        '
        'RadioButtonAutoTakeAsk
        '
        Me.RadioButtonAutoTakeAsk.AutoSize = True
        Me.RadioButtonAutoTakeAsk.Checked = True
        Me.RadioButtonAutoTakeAsk.Location = New System.Drawing.Point(40, 20)
        Me.RadioButtonAutoTakeAsk.Name = "RadioButtonAutoTakeAsk"
        Me.RadioButtonAutoTakeAsk.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonAutoTakeAsk.TabIndex = 0
        Me.RadioButtonAutoTakeAsk.TabStop = True
        Me.RadioButtonAutoTakeAsk.Text = "查询"
        Me.RadioButtonAutoTakeAsk.UseVisualStyleBackColor = True
        '
        'RadioButtonAutoTakeEnd
        '
        Me.RadioButtonAutoTakeEnd.AutoSize = True
        Me.RadioButtonAutoTakeEnd.Location = New System.Drawing.Point(240, 20)
        Me.RadioButtonAutoTakeEnd.Name = "RadioButtonAutoTakeEnd"
        Me.RadioButtonAutoTakeEnd.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonAutoTakeEnd.TabIndex = 2
        Me.RadioButtonAutoTakeEnd.Text = "停止"
        Me.RadioButtonAutoTakeEnd.UseVisualStyleBackColor = True
        '
        'RadioButtonAutoTakeStart
        '
        Me.RadioButtonAutoTakeStart.AutoSize = True
        Me.RadioButtonAutoTakeStart.Location = New System.Drawing.Point(140, 20)
        Me.RadioButtonAutoTakeStart.Name = "RadioButtonAutoTakeStart"
        Me.RadioButtonAutoTakeStart.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonAutoTakeStart.TabIndex = 1
        Me.RadioButtonAutoTakeStart.Text = "开始"
        Me.RadioButtonAutoTakeStart.UseVisualStyleBackColor = True
        '
        'ClassMyTabPageTTS
        '
        Me.ClassMyTabPageTTS.Controls.Add(Me.TextBoxTTS)
        Me.ClassMyTabPageTTS.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageTTS.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageTTS.Name = "ClassMyTabPageTTS"
        Me.ClassMyTabPageTTS.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageTTS.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageTTS.TabIndex = 27
        Me.ClassMyTabPageTTS.Text = "语音播报"
        Me.ClassMyTabPageTTS.UseVisualStyleBackColor = True
        '
        'TextBoxTTS
        '
        Me.TextBoxTTS.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBoxTTS.Location = New System.Drawing.Point(3, 3)
        Me.TextBoxTTS.Multiline = True
        Me.TextBoxTTS.Name = "TextBoxTTS"
        Me.TextBoxTTS.Size = New System.Drawing.Size(468, 91)
        Me.TextBoxTTS.TabIndex = 1
        '
        'ClassMyTabPageACCAlert
        '
        Me.ClassMyTabPageACCAlert.Controls.Add(Me.GroupBoxACCAlert)
        Me.ClassMyTabPageACCAlert.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageACCAlert.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageACCAlert.Name = "ClassMyTabPageACCAlert"
        Me.ClassMyTabPageACCAlert.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageACCAlert.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageACCAlert.TabIndex = 28
        Me.ClassMyTabPageACCAlert.Text = "点/熄火报警"
        Me.ClassMyTabPageACCAlert.UseVisualStyleBackColor = True
        '
        'GroupBoxACCAlert
        '
        Me.GroupBoxACCAlert.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxACCAlert.BackgroundImage = CType(resources.GetObject("GroupBoxACCAlert.BackgroundImage"), System.Drawing.Image)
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
        Me.GroupBoxACCAlert.TabStop = False
        Me.GroupBoxACCAlert.Text = "选项"
        '
        'RadioButtonACCAlertClose
        '
        Me.RadioButtonACCAlertClose.AutoSize = True
        Me.RadioButtonACCAlertClose.Location = New System.Drawing.Point(239, 32)
        Me.RadioButtonACCAlertClose.Name = "RadioButtonACCAlertClose"
        Me.RadioButtonACCAlertClose.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonACCAlertClose.TabIndex = 1
        Me.RadioButtonACCAlertClose.Text = "关闭"
        Me.RadioButtonACCAlertClose.UseVisualStyleBackColor = True
        '
        'RadioButtonACCAlertOpen
        '
        Me.RadioButtonACCAlertOpen.AutoSize = True
        Me.RadioButtonACCAlertOpen.Checked = True
        Me.RadioButtonACCAlertOpen.Location = New System.Drawing.Point(103, 32)
        Me.RadioButtonACCAlertOpen.Name = "RadioButtonACCAlertOpen"
        Me.RadioButtonACCAlertOpen.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonACCAlertOpen.TabIndex = 0
        Me.RadioButtonACCAlertOpen.TabStop = True
        Me.RadioButtonACCAlertOpen.Text = "打开"
        Me.RadioButtonACCAlertOpen.UseVisualStyleBackColor = True
        '
        'ClassMyTabPageTransMode
        '
        Me.ClassMyTabPageTransMode.Controls.Add(Me.GroupBoxTransMode)
        Me.ClassMyTabPageTransMode.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageTransMode.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageTransMode.Name = "ClassMyTabPageTransMode"
        Me.ClassMyTabPageTransMode.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageTransMode.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageTransMode.TabIndex = 29
        Me.ClassMyTabPageTransMode.Text = "传输模式"
        Me.ClassMyTabPageTransMode.UseVisualStyleBackColor = True
        '
        'GroupBoxTransMode
        '
        Me.GroupBoxTransMode.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxTransMode.BackgroundImage = CType(resources.GetObject("GroupBoxTransMode.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxTransMode.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxTransMode.Controls.Add(Me.LabelTransMode)
        Me.GroupBoxTransMode.Controls.Add(Me.ComboBoxTransMode)
        Me.GroupBoxTransMode.Controls.Add(Me.LabelDevModel)
        Me.GroupBoxTransMode.Controls.Add(Me.NumericUpDownModeSelect)
        Me.GroupBoxTransMode.Dock = System.Windows.Forms.DockStyle.Top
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
    End Sub

End Class
