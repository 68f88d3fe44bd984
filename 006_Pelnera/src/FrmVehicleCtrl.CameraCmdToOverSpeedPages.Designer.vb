Partial Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVehicleCtrl))
        'RadioButtonCut
        '
        Me.RadioButtonCut.Name = "RadioButtonCut"
        Me.RadioButtonCut.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonCut.TabIndex = 4
        Me.RadioButtonCut.Text = "断油断电"
        Me.RadioButtonCut.UseVisualStyleBackColor = True
        '
        'RadioButtonSendMsg
        '
        Me.RadioButtonSendMsg.AutoSize = True
        Me.RadioButtonSendMsg.Location = New System.Drawing.Point(323, 40)
        Me.RadioButtonSendMsg.Name = "RadioButtonSendMsg"
        Me.RadioButtonSendMsg.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonSendMsg.TabIndex = 3
        Me.RadioButtonSendMsg.Text = "发送消息"
        Me.RadioButtonSendMsg.UseVisualStyleBackColor = True
        '
        'RadioButtonOverSpeed
        '
        Me.RadioButtonOverSpeed.AutoSize = True
        Me.RadioButtonOverSpeed.Location = New System.Drawing.Point(223, 20)
        Me.RadioButtonOverSpeed.Name = "RadioButtonOverSpeed"
        Me.RadioButtonOverSpeed.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonOverSpeed.TabIndex = 2
        Me.RadioButtonOverSpeed.Text = "超速报警"
        Me.RadioButtonOverSpeed.UseVisualStyleBackColor = True
        '
        'RadioButtonSetInterval
        '
        Me.RadioButtonSetInterval.AutoSize = True
        Me.RadioButtonSetInterval.Location = New System.Drawing.Point(123, 20)
        Me.RadioButtonSetInterval.Name = "RadioButtonSetInterval"
        Me.RadioButtonSetInterval.Size = New System.Drawing.Size(95, 16)
        Me.RadioButtonSetInterval.TabIndex = 1
        Me.RadioButtonSetInterval.Text = "设置时间间隔"
        Me.RadioButtonSetInterval.UseVisualStyleBackColor = True
        '
        'RadioButtonParaQuery
        '
        Me.RadioButtonParaQuery.AutoSize = True
        Me.RadioButtonParaQuery.Checked = True
        Me.RadioButtonParaQuery.Location = New System.Drawing.Point(23, 20)
        Me.RadioButtonParaQuery.Name = "RadioButtonParaQuery"
        Me.RadioButtonParaQuery.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonParaQuery.TabIndex = 0
        Me.RadioButtonParaQuery.TabStop = True
        Me.RadioButtonParaQuery.Text = "参数查询"
        Me.RadioButtonParaQuery.UseVisualStyleBackColor = True
        '
        'ClassMyTabPageCameraCmd
        '
        Me.ClassMyTabPageCameraCmd.Controls.Add(Me.GroupBoxCameraCmdList)
        Me.ClassMyTabPageCameraCmd.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageCameraCmd.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageCameraCmd.Name = "ClassMyTabPageCameraCmd"
        Me.ClassMyTabPageCameraCmd.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageCameraCmd.Size = New System.Drawing.Size(472, 205)
        Me.ClassMyTabPageCameraCmd.TabIndex = 2
        Me.ClassMyTabPageCameraCmd.Text = "摄像头命令"
        Me.ClassMyTabPageCameraCmd.UseVisualStyleBackColor = True
        '
        'GroupBoxCameraCmdList
        '
        Me.GroupBoxCameraCmdList.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxCameraCmdList.BackgroundImage = CType(resources.GetObject("GroupBoxCameraCmdList.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxCameraCmdList.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxCameraCmdList.Controls.Add(Me.GroupBoxAutoTake)
        Me.GroupBoxCameraCmdList.Controls.Add(Me.RadioButtonAutoTake)
        Me.GroupBoxCameraCmdList.Controls.Add(Me.RadioButtonPhotoTest)
        Me.GroupBoxCameraCmdList.Controls.Add(Me.RadioButtonPhotoColor)
        Me.GroupBoxCameraCmdList.Controls.Add(Me.RadioButtonSaturation)
        Me.GroupBoxCameraCmdList.Controls.Add(Me.RadioButtonContrast)
        Me.GroupBoxCameraCmdList.Controls.Add(Me.RadioButtonLight)
        Me.GroupBoxCameraCmdList.Controls.Add(Me.LabelCamera)
        Me.GroupBoxCameraCmdList.Controls.Add(Me.RadioButtonReadPhoto)
        Me.GroupBoxCameraCmdList.Controls.Add(Me.ComboBoxCamera)
        Me.GroupBoxCameraCmdList.Controls.Add(Me.RadioButtonTakePhoto)
        Me.GroupBoxCameraCmdList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxCameraCmdList.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxCameraCmdList.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxCameraCmdList.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxCameraCmdList.Name = "GroupBoxCameraCmdList"
        Me.GroupBoxCameraCmdList.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxCameraCmdList.Size = New System.Drawing.Size(466, 199)
        Me.GroupBoxCameraCmdList.TabIndex = 0
        Me.GroupBoxCameraCmdList.TabStop = False
        Me.GroupBoxCameraCmdList.Text = "命令列表"
        '
        'GroupBoxAutoTake
        '
        Me.GroupBoxAutoTake.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxAutoTake.BackgroundImage = CType(resources.GetObject("GroupBoxAutoTake.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxAutoTake.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxAutoTake.Controls.Add(Me.RadioButtonAutoTake4)
        Me.GroupBoxAutoTake.Controls.Add(Me.RadioButtonAutoTake3)
        Me.GroupBoxAutoTake.Controls.Add(Me.RadioButtonAutoTake2)
        Me.GroupBoxAutoTake.Controls.Add(Me.RadioButtonAutoTake1)
        Me.GroupBoxAutoTake.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxAutoTake.Location = New System.Drawing.Point(3, 80)
        Me.GroupBoxAutoTake.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxAutoTake.Name = "GroupBoxAutoTake"
        Me.GroupBoxAutoTake.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxAutoTake.Size = New System.Drawing.Size(446, 48)
        Me.GroupBoxAutoTake.TabIndex = 10
        Me.GroupBoxAutoTake.TabStop = False
        Me.GroupBoxAutoTake.Text = "选择图片质量"
        Me.GroupBoxAutoTake.Visible = False
        '
        'RadioButtonAutoTake4
        '
        Me.RadioButtonAutoTake4.AutoSize = True
        Me.RadioButtonAutoTake4.Location = New System.Drawing.Point(244, 21)
        Me.RadioButtonAutoTake4.Name = "RadioButtonAutoTake4"
        Me.RadioButtonAutoTake4.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonAutoTake4.TabIndex = 3
        Me.RadioButtonAutoTake4.Text = "较差"
        Me.RadioButtonAutoTake4.UseVisualStyleBackColor = True
        '
        'RadioButtonAutoTake3
        '
        Me.RadioButtonAutoTake3.AutoSize = True
        Me.RadioButtonAutoTake3.Location = New System.Drawing.Point(173, 21)
        Me.RadioButtonAutoTake3.Name = "RadioButtonAutoTake3"
        Me.RadioButtonAutoTake3.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonAutoTake3.TabIndex = 2
        Me.RadioButtonAutoTake3.Text = "一般"
        Me.RadioButtonAutoTake3.UseVisualStyleBackColor = True
        '
        'RadioButtonAutoTake2
        '
        Me.RadioButtonAutoTake2.AutoSize = True
        Me.RadioButtonAutoTake2.Checked = True
        Me.RadioButtonAutoTake2.Location = New System.Drawing.Point(95, 21)
        Me.RadioButtonAutoTake2.Name = "RadioButtonAutoTake2"
        Me.RadioButtonAutoTake2.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonAutoTake2.TabIndex = 1
        Me.RadioButtonAutoTake2.TabStop = True
        Me.RadioButtonAutoTake2.Text = "较好"
        Me.RadioButtonAutoTake2.UseVisualStyleBackColor = True
        '
        'RadioButtonAutoTake1
        '
        Me.RadioButtonAutoTake1.AutoSize = True
        Me.RadioButtonAutoTake1.Location = New System.Drawing.Point(16, 21)
        Me.RadioButtonAutoTake1.Name = "RadioButtonAutoTake1"
        Me.RadioButtonAutoTake1.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonAutoTake1.TabIndex = 0
        Me.RadioButtonAutoTake1.Text = "最好"
        Me.RadioButtonAutoTake1.UseVisualStyleBackColor = True
        '
        'RadioButtonAutoTake
        '
        Me.RadioButtonAutoTake.AutoSize = True
        Me.RadioButtonAutoTake.Location = New System.Drawing.Point(323, 60)
        Me.RadioButtonAutoTake.Name = "RadioButtonAutoTake"
        Me.RadioButtonAutoTake.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonAutoTake.TabIndex = 9
        Me.RadioButtonAutoTake.Text = "自动拍摄"
        Me.RadioButtonAutoTake.UseVisualStyleBackColor = True
        '
        'RadioButtonPhotoTest
        '
        Me.RadioButtonPhotoTest.AutoSize = True
        Me.RadioButtonPhotoTest.Location = New System.Drawing.Point(223, 60)
        Me.RadioButtonPhotoTest.Name = "RadioButtonPhotoTest"
        Me.RadioButtonPhotoTest.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonPhotoTest.TabIndex = 8
        Me.RadioButtonPhotoTest.Text = "测试"
        Me.RadioButtonPhotoTest.UseVisualStyleBackColor = True
        '
        'RadioButtonPhotoColor
        '
        Me.RadioButtonPhotoColor.AutoSize = True
        Me.RadioButtonPhotoColor.Location = New System.Drawing.Point(123, 60)
        Me.RadioButtonPhotoColor.Name = "RadioButtonPhotoColor"
        Me.RadioButtonPhotoColor.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonPhotoColor.TabIndex = 7
        Me.RadioButtonPhotoColor.Text = "色度"
        Me.RadioButtonPhotoColor.UseVisualStyleBackColor = True
        '
        'RadioButtonSaturation
        '
        Me.RadioButtonSaturation.AutoSize = True
        Me.RadioButtonSaturation.Location = New System.Drawing.Point(23, 60)
        Me.RadioButtonSaturation.Name = "RadioButtonSaturation"
        Me.RadioButtonSaturation.Size = New System.Drawing.Size(83, 16)
        Me.RadioButtonSaturation.TabIndex = 6
        Me.RadioButtonSaturation.Text = "调整饱和度"
        Me.RadioButtonSaturation.UseVisualStyleBackColor = True
        '
        'RadioButtonContrast
        '
        Me.RadioButtonContrast.AutoSize = True
        Me.RadioButtonContrast.Location = New System.Drawing.Point(323, 40)
        Me.RadioButtonContrast.Name = "RadioButtonContrast"
        Me.RadioButtonContrast.Size = New System.Drawing.Size(83, 16)
        Me.RadioButtonContrast.TabIndex = 5
        Me.RadioButtonContrast.Text = "调整对比度"
        Me.RadioButtonContrast.UseVisualStyleBackColor = True
        '
        'RadioButtonLight
        '
        Me.RadioButtonLight.AutoSize = True
        Me.RadioButtonLight.Location = New System.Drawing.Point(223, 40)
        Me.RadioButtonLight.Name = "RadioButtonLight"
        Me.RadioButtonLight.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonLight.TabIndex = 4
        Me.RadioButtonLight.Text = "调整亮度"
        Me.RadioButtonLight.UseVisualStyleBackColor = True
        '
        'LabelCamera
        '
        Me.LabelCamera.AutoSize = True
        Me.LabelCamera.BackColor = System.Drawing.Color.Transparent
        Me.LabelCamera.Location = New System.Drawing.Point(23, 20)
        Me.LabelCamera.Name = "LabelCamera"
        Me.LabelCamera.Size = New System.Drawing.Size(77, 12)
        Me.LabelCamera.TabIndex = 3
        Me.LabelCamera.Text = "选择摄像头："
        '
        'RadioButtonReadPhoto
        '
        Me.RadioButtonReadPhoto.AutoSize = True
        Me.RadioButtonReadPhoto.Location = New System.Drawing.Point(123, 40)
        Me.RadioButtonReadPhoto.Name = "RadioButtonReadPhoto"
        Me.RadioButtonReadPhoto.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonReadPhoto.TabIndex = 1
        Me.RadioButtonReadPhoto.Text = "读取图片"
        Me.RadioButtonReadPhoto.UseVisualStyleBackColor = True
        '
        'ComboBoxCamera
        '
        Me.ComboBoxCamera.FormattingEnabled = True
        Me.ComboBoxCamera.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.ComboBoxCamera.Location = New System.Drawing.Point(103, 15)
        Me.ComboBoxCamera.Name = "ComboBoxCamera"
        Me.ComboBoxCamera.Size = New System.Drawing.Size(121, 20)
        Me.ComboBoxCamera.Sorted = True
        Me.ComboBoxCamera.TabIndex = 2
        Me.ComboBoxCamera.Text = "1"
        '
        'RadioButtonTakePhoto
        '
        Me.RadioButtonTakePhoto.AutoSize = True
        Me.RadioButtonTakePhoto.Checked = True
        Me.RadioButtonTakePhoto.Location = New System.Drawing.Point(23, 40)
        Me.RadioButtonTakePhoto.Name = "RadioButtonTakePhoto"
        Me.RadioButtonTakePhoto.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonTakePhoto.TabIndex = 0
        Me.RadioButtonTakePhoto.TabStop = True
        Me.RadioButtonTakePhoto.Text = "拍摄图片"
        Me.RadioButtonTakePhoto.UseVisualStyleBackColor = True
        '
        'TextBoxSearchVno
        '
        Me.TextBoxSearchVno.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxSearchVno.Location = New System.Drawing.Point(3, 3)
        Me.TextBoxSearchVno.Name = "TextBoxSearchVno"
        Me.TextBoxSearchVno.Size = New System.Drawing.Size(212, 21)
        Me.TextBoxSearchVno.TabIndex = 1
        '
        'TreeViewVehicleControl
        '
        Me.TreeViewVehicleControl.CheckBoxes = True
        Me.TreeViewVehicleControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewVehicleControl.HotTracking = True
        Me.TreeViewVehicleControl.Location = New System.Drawing.Point(3, 33)
        Me.TreeViewVehicleControl.Name = "TreeViewVehicleControl"
        Me.TableLayoutPanel1.SetRowSpan(Me.TreeViewVehicleControl, 2)
        Me.TreeViewVehicleControl.ShowNodeToolTips = True
        Me.TreeViewVehicleControl.Size = New System.Drawing.Size(212, 419)
        Me.TreeViewVehicleControl.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TabControlCmdPara)
        Me.Panel1.Controls.Add(Me.ButtonParaQuery)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(220, 233)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(476, 220)
        Me.Panel1.TabIndex = 2
        '
        'TabControlCmdPara
        '
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageParaQuery)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageSetInterval)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageOverSpeed)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageSendMsg)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageCut)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageModifyMsg)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageModifyID)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageModifyIP)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageCancelAlert)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageStopAlert)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageSleep)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageListen)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageReset)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageTakePhoto)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageReadPhoto)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageLight)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageContrast)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageSaturation)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPagePhotoColor)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPagePhotoTest)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPagePosition)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageCompressMode)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageMsg)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageAutoTake)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageTTS)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageACCAlert)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageTransMode)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageDistance)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageUpdate)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPagePhoneSet)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageChannelAlert)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageOilAlert)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageWeiYiAlert)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageDriveLongTime)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageLowSpeedAlert)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageSetDistance)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageComControl)
        Me.TabControlCmdPara.Controls.Add(Me.ClassMyTabPageTaxiMsg)
        Me.TabControlCmdPara.Controls.Add(Me.TabPageGuaiDian)
        Me.TabControlCmdPara.Controls.Add(Me.TabPageSendSms)
        Me.TabControlCmdPara.Controls.Add(Me.TabPageCorrectTime)
        Me.TabControlCmdPara.Controls.Add(Me.TabPageWorkSheetSet)
        Me.TabControlCmdPara.Controls.Add(Me.TabPageLongTimeWorkMode)
        Me.TabControlCmdPara.Controls.Add(Me.TabPageLedAlert)
        Me.TabControlCmdPara.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabControlCmdPara.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControlCmdPara.ForeColor = System.Drawing.Color.Black
        Me.TabControlCmdPara.Location = New System.Drawing.Point(0, 0)
        Me.TabControlCmdPara.Name = "TabControlCmdPara"
        Me.TabControlCmdPara.SelectedIndex = 0
        Me.TabControlCmdPara.Size = New System.Drawing.Size(476, 186)
        Me.TabControlCmdPara.TabIndex = 0
        '
        'ClassMyTabPageParaQuery
        '
        Me.ClassMyTabPageParaQuery.Controls.Add(Me.GroupBoxParaQuery)
        Me.ClassMyTabPageParaQuery.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageParaQuery.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageParaQuery.Name = "ClassMyTabPageParaQuery"
        Me.ClassMyTabPageParaQuery.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageParaQuery.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageParaQuery.TabIndex = 0
        Me.ClassMyTabPageParaQuery.Text = "参数查询"
        Me.ClassMyTabPageParaQuery.UseVisualStyleBackColor = True
        '
        'GroupBoxParaQuery
        '
        Me.GroupBoxParaQuery.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxParaQuery.BackgroundImage = CType(resources.GetObject("GroupBoxParaQuery.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxParaQuery.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxParaQuery.Controls.Add(Me.CheckBoxCurrentPort)
        Me.GroupBoxParaQuery.Controls.Add(Me.CheckBoxIsPressed)
        Me.GroupBoxParaQuery.Controls.Add(Me.CheckBoxGprs)
        Me.GroupBoxParaQuery.Controls.Add(Me.CheckBoxGsm)
        Me.GroupBoxParaQuery.Controls.Add(Me.CheckBoxGSMCenter)
        Me.GroupBoxParaQuery.Controls.Add(Me.CheckBoxNetTest)
        Me.GroupBoxParaQuery.Controls.Add(Me.CheckBoxOverSpeed)
        Me.GroupBoxParaQuery.Controls.Add(Me.CheckBoxLightStatus)
        Me.GroupBoxParaQuery.Controls.Add(Me.CheckBoxAPN)
        Me.GroupBoxParaQuery.Controls.Add(Me.CheckBoxCurrentIP)
        Me.GroupBoxParaQuery.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxParaQuery.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxParaQuery.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxParaQuery.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxParaQuery.Name = "GroupBoxParaQuery"
        Me.GroupBoxParaQuery.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxParaQuery.Size = New System.Drawing.Size(468, 102)
        Me.GroupBoxParaQuery.TabIndex = 11
        Me.GroupBoxParaQuery.TabStop = False
        Me.GroupBoxParaQuery.Text = "参数查询"
        '
        'CheckBoxCurrentPort
        '
        Me.CheckBoxCurrentPort.AutoSize = True
        Me.CheckBoxCurrentPort.Location = New System.Drawing.Point(110, 40)
        Me.CheckBoxCurrentPort.Name = "CheckBoxCurrentPort"
        Me.CheckBoxCurrentPort.Size = New System.Drawing.Size(60, 16)
        Me.CheckBoxCurrentPort.TabIndex = 5
        Me.CheckBoxCurrentPort.Text = "端口号"
        '
        'CheckBoxIsPressed
        '
        Me.CheckBoxIsPressed.AutoSize = True
        Me.CheckBoxIsPressed.Location = New System.Drawing.Point(10, 40)
        Me.CheckBoxIsPressed.Name = "CheckBoxIsPressed"
        Me.CheckBoxIsPressed.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxIsPressed.TabIndex = 10
        Me.CheckBoxIsPressed.Text = "是否压缩"
        '
        'CheckBoxGprs
        '
        Me.CheckBoxGprs.AutoSize = True
        Me.CheckBoxGprs.Location = New System.Drawing.Point(10, 20)
        Me.CheckBoxGprs.Name = "CheckBoxGprs"
        Me.CheckBoxGprs.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxGprs.TabIndex = 0
        Me.CheckBoxGprs.Text = "GPRS定位间隔"
        '
        'CheckBoxGsm
        '
        Me.CheckBoxGsm.AutoSize = True
        Me.CheckBoxGsm.Location = New System.Drawing.Point(110, 20)
        Me.CheckBoxGsm.Name = "CheckBoxGsm"
        Me.CheckBoxGsm.Size = New System.Drawing.Size(66, 16)
        Me.CheckBoxGsm.TabIndex = 1
        Me.CheckBoxGsm.Text = "GSM间隔"
        '
        'CheckBoxGSMCenter
        '
        Me.CheckBoxGSMCenter.AutoSize = True
        Me.CheckBoxGSMCenter.Location = New System.Drawing.Point(180, 40)
        Me.CheckBoxGSMCenter.Name = "CheckBoxGSMCenter"
        Me.CheckBoxGSMCenter.Size = New System.Drawing.Size(90, 16)
        Me.CheckBoxGSMCenter.TabIndex = 8
        Me.CheckBoxGSMCenter.Text = "GSM控制中心"
        '
        'CheckBoxNetTest
        '
        Me.CheckBoxNetTest.AutoSize = True
        Me.CheckBoxNetTest.Location = New System.Drawing.Point(180, 20)
        Me.CheckBoxNetTest.Name = "CheckBoxNetTest"
        Me.CheckBoxNetTest.Size = New System.Drawing.Size(108, 16)
        Me.CheckBoxNetTest.TabIndex = 2
        Me.CheckBoxNetTest.Text = "网络测试包间隔"
        '
        'CheckBoxOverSpeed
        '
        Me.CheckBoxOverSpeed.AutoSize = True
        Me.CheckBoxOverSpeed.Location = New System.Drawing.Point(290, 40)
        Me.CheckBoxOverSpeed.Name = "CheckBoxOverSpeed"
        Me.CheckBoxOverSpeed.Size = New System.Drawing.Size(84, 16)
        Me.CheckBoxOverSpeed.TabIndex = 7
        Me.CheckBoxOverSpeed.Text = "超速报警值"
        '
        'CheckBoxLightStatus
        '
        Me.CheckBoxLightStatus.AutoSize = True
        Me.CheckBoxLightStatus.Location = New System.Drawing.Point(290, 20)
        Me.CheckBoxLightStatus.Name = "CheckBoxLightStatus"
        Me.CheckBoxLightStatus.Size = New System.Drawing.Size(84, 16)
        Me.CheckBoxLightStatus.TabIndex = 3
        Me.CheckBoxLightStatus.Text = "指示灯状态"
        '
        'CheckBoxAPN
        '
        Me.CheckBoxAPN.AutoSize = True
        Me.CheckBoxAPN.Location = New System.Drawing.Point(380, 40)
        Me.CheckBoxAPN.Name = "CheckBoxAPN"
        Me.CheckBoxAPN.Size = New System.Drawing.Size(66, 16)
        Me.CheckBoxAPN.TabIndex = 6
        Me.CheckBoxAPN.Text = "APN参数"
        '
        'CheckBoxCurrentIP
        '
        Me.CheckBoxCurrentIP.AutoSize = True
        Me.CheckBoxCurrentIP.Location = New System.Drawing.Point(380, 20)
        Me.CheckBoxCurrentIP.Name = "CheckBoxCurrentIP"
        Me.CheckBoxCurrentIP.Size = New System.Drawing.Size(60, 16)
        Me.CheckBoxCurrentIP.TabIndex = 4
        Me.CheckBoxCurrentIP.Text = "当前IP"
        '
        'ClassMyTabPageSetInterval
        '
        Me.ClassMyTabPageSetInterval.Controls.Add(Me.CheckBoxTempControl)
        Me.ClassMyTabPageSetInterval.Controls.Add(Me.GroupBoxInterval)
        Me.ClassMyTabPageSetInterval.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageSetInterval.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageSetInterval.Name = "ClassMyTabPageSetInterval"
        Me.ClassMyTabPageSetInterval.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageSetInterval.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageSetInterval.TabIndex = 1
        Me.ClassMyTabPageSetInterval.Text = "设置时间间隔"
        Me.ClassMyTabPageSetInterval.UseVisualStyleBackColor = True
        '
        'GroupBoxInterval
        '
        Me.GroupBoxInterval.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxInterval.BackgroundImage = CType(resources.GetObject("GroupBoxInterval.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxInterval.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxInterval.Controls.Add(Me.MaskedTextBoxEmergencyInterval)
        Me.GroupBoxInterval.Controls.Add(Me.LabelEmergencyInterval)
        Me.GroupBoxInterval.Controls.Add(Me.MaskedTextBoxDriverNotLoginInterval)
        Me.GroupBoxInterval.Controls.Add(Me.LabelDriverNotLoginInterval)
        Me.GroupBoxInterval.Controls.Add(Me.ComboBoxMobileInterval)
        Me.GroupBoxInterval.Controls.Add(Me.LabelMobileInteral)
        Me.GroupBoxInterval.Controls.Add(Me.LabelGPRS)
        Me.GroupBoxInterval.Controls.Add(Me.TextBoxBatch)
        Me.GroupBoxInterval.Controls.Add(Me.LabelGSM)
        Me.GroupBoxInterval.Controls.Add(Me.CheckBoxBatch)
        Me.GroupBoxInterval.Controls.Add(Me.LabelNet)
        Me.GroupBoxInterval.Controls.Add(Me.TextBoxNet)
        Me.GroupBoxInterval.Controls.Add(Me.LabelGPRSNOTE)
        Me.GroupBoxInterval.Controls.Add(Me.TextBoxGSM)
        Me.GroupBoxInterval.Controls.Add(Me.LabelGSMNOTE)
        Me.GroupBoxInterval.Controls.Add(Me.TextBoxGPRS)
        Me.GroupBoxInterval.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxInterval.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxInterval.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxInterval.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxInterval.Name = "GroupBoxInterval"
        Me.GroupBoxInterval.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxInterval.Size = New System.Drawing.Size(468, 102)
        Me.GroupBoxInterval.TabIndex = 10
        Me.GroupBoxInterval.TabStop = False
        Me.GroupBoxInterval.Text = "设置时间间隔"
        '
        'MaskedTextBoxEmergencyInterval
        '
        Me.MaskedTextBoxEmergencyInterval.Location = New System.Drawing.Point(319, 58)
        Me.MaskedTextBoxEmergencyInterval.Margin = New System.Windows.Forms.Padding(2)
        Me.MaskedTextBoxEmergencyInterval.Mask = "99999"
        Me.MaskedTextBoxEmergencyInterval.Name = "MaskedTextBoxEmergencyInterval"
        Me.MaskedTextBoxEmergencyInterval.Size = New System.Drawing.Size(76, 21)
        Me.MaskedTextBoxEmergencyInterval.TabIndex = 15
        Me.MaskedTextBoxEmergencyInterval.Text = "30"
        '
        'LabelEmergencyInterval
        '
        Me.LabelEmergencyInterval.AutoSize = True
        Me.LabelEmergencyInterval.BackColor = System.Drawing.Color.Transparent
        Me.LabelEmergencyInterval.Location = New System.Drawing.Point(209, 60)
        Me.LabelEmergencyInterval.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelEmergencyInterval.Name = "LabelEmergencyInterval"
        Me.LabelEmergencyInterval.Size = New System.Drawing.Size(113, 12)
        Me.LabelEmergencyInterval.TabIndex = 14
        Me.LabelEmergencyInterval.Text = "紧急报警定位间隔："
        '
        'MaskedTextBoxDriverNotLoginInterval
        '
        Me.MaskedTextBoxDriverNotLoginInterval.Location = New System.Drawing.Point(319, 38)
        Me.MaskedTextBoxDriverNotLoginInterval.Margin = New System.Windows.Forms.Padding(2)
        Me.MaskedTextBoxDriverNotLoginInterval.Mask = "99999"
        Me.MaskedTextBoxDriverNotLoginInterval.Name = "MaskedTextBoxDriverNotLoginInterval"
        Me.MaskedTextBoxDriverNotLoginInterval.Size = New System.Drawing.Size(76, 21)
        Me.MaskedTextBoxDriverNotLoginInterval.TabIndex = 13
        Me.MaskedTextBoxDriverNotLoginInterval.Text = "120"
        Me.MaskedTextBoxDriverNotLoginInterval.ValidatingType = GetType(Integer)
        '
        'LabelDriverNotLoginInterval
        '
        Me.LabelDriverNotLoginInterval.AutoSize = True
        Me.LabelDriverNotLoginInterval.BackColor = System.Drawing.Color.Transparent
        Me.LabelDriverNotLoginInterval.Location = New System.Drawing.Point(209, 40)
        Me.LabelDriverNotLoginInterval.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelDriverNotLoginInterval.Name = "LabelDriverNotLoginInterval"
        Me.LabelDriverNotLoginInterval.Size = New System.Drawing.Size(113, 12)
        Me.LabelDriverNotLoginInterval.TabIndex = 12
        Me.LabelDriverNotLoginInterval.Text = "驾驶员未登陆间隔："
        '
        'ComboBoxMobileInterval
        '
        Me.ComboBoxMobileInterval.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxMobileInterval.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxMobileInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxMobileInterval.FormattingEnabled = True
        Me.ComboBoxMobileInterval.Items.AddRange(New Object() {"5", "15", "30", "60", "120", "240"})
        Me.ComboBoxMobileInterval.Location = New System.Drawing.Point(116, 80)
        Me.ComboBoxMobileInterval.Name = "ComboBoxMobileInterval"
        Me.ComboBoxMobileInterval.Size = New System.Drawing.Size(94, 20)
        Me.ComboBoxMobileInterval.TabIndex = 11
        Me.ComboBoxMobileInterval.Visible = False
        '
        'LabelMobileInteral
        '
        Me.LabelMobileInteral.AutoSize = True
        Me.LabelMobileInteral.BackColor = System.Drawing.Color.Transparent
        Me.LabelMobileInteral.Location = New System.Drawing.Point(6, 82)
        Me.LabelMobileInteral.Name = "LabelMobileInteral"
        Me.LabelMobileInteral.Size = New System.Drawing.Size(65, 12)
        Me.LabelMobileInteral.TabIndex = 10
        Me.LabelMobileInteral.Text = "定位间隔："
        Me.LabelMobileInteral.Visible = False
        '
        'LabelGPRS
        '
        Me.LabelGPRS.AutoSize = True
        Me.LabelGPRS.BackColor = System.Drawing.Color.Transparent
        Me.LabelGPRS.Location = New System.Drawing.Point(6, 15)
        Me.LabelGPRS.Name = "LabelGPRS"
        Me.LabelGPRS.Size = New System.Drawing.Size(89, 12)
        Me.LabelGPRS.TabIndex = 0
        Me.LabelGPRS.Text = "点火定位间隔："
        '
        'TextBoxBatch
        '
        Me.TextBoxBatch.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxBatch.Location = New System.Drawing.Point(357, 13)
        Me.TextBoxBatch.Name = "TextBoxBatch"
        Me.TextBoxBatch.Size = New System.Drawing.Size(38, 21)
        Me.TextBoxBatch.TabIndex = 9
        Me.TextBoxBatch.Visible = False
        '
        'LabelGSM
        '
        Me.LabelGSM.AutoSize = True
        Me.LabelGSM.BackColor = System.Drawing.Color.Transparent
        Me.LabelGSM.Location = New System.Drawing.Point(6, 40)
        Me.LabelGSM.Name = "LabelGSM"
        Me.LabelGSM.Size = New System.Drawing.Size(113, 12)
        Me.LabelGSM.TabIndex = 0
        Me.LabelGSM.Text = "熄火休眠定位间隔："
        '
        'CheckBoxBatch
        '
        Me.CheckBoxBatch.AutoSize = True
        Me.CheckBoxBatch.Location = New System.Drawing.Point(307, 14)
        Me.CheckBoxBatch.Name = "CheckBoxBatch"
        Me.CheckBoxBatch.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxBatch.TabIndex = 7
        Me.CheckBoxBatch.Text = "分批"
        '
        'LabelNet
        '
        Me.LabelNet.AutoSize = True
        Me.LabelNet.BackColor = System.Drawing.Color.Transparent
        Me.LabelNet.Location = New System.Drawing.Point(5, 60)
        Me.LabelNet.Name = "LabelNet"
        Me.LabelNet.Size = New System.Drawing.Size(65, 12)
        Me.LabelNet.TabIndex = 0
        Me.LabelNet.Text = "心跳间隔："
        '
        'TextBoxNet
        '
        Me.TextBoxNet.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxNet.Location = New System.Drawing.Point(116, 58)
        Me.TextBoxNet.Mask = "99999"
        Me.TextBoxNet.Name = "TextBoxNet"
        Me.TextBoxNet.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxNet.TabIndex = 6
        Me.TextBoxNet.Text = "60"
        Me.TextBoxNet.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxNet.ValidatingType = GetType(Integer)
        '
        'LabelGPRSNOTE
        '
        Me.LabelGPRSNOTE.AutoSize = True
        Me.LabelGPRSNOTE.BackColor = System.Drawing.Color.Transparent
        Me.LabelGPRSNOTE.Location = New System.Drawing.Point(209, 15)
        Me.LabelGPRSNOTE.Name = "LabelGPRSNOTE"
        Me.LabelGPRSNOTE.Size = New System.Drawing.Size(95, 12)
        Me.LabelGPRSNOTE.TabIndex = 2
        Me.LabelGPRSNOTE.Text = "建议为30秒-60秒"
        '
        'TextBoxGSM
        '
        Me.TextBoxGSM.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxGSM.Location = New System.Drawing.Point(116, 36)
        Me.TextBoxGSM.Mask = "99999"
        Me.TextBoxGSM.Name = "TextBoxGSM"
        Me.TextBoxGSM.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxGSM.TabIndex = 5
        Me.TextBoxGSM.Text = "120"
        Me.TextBoxGSM.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxGSM.ValidatingType = GetType(Integer)
        '
        'LabelGSMNOTE
        '
        Me.LabelGSMNOTE.AutoSize = True
        Me.LabelGSMNOTE.BackColor = System.Drawing.Color.Transparent
        Me.LabelGSMNOTE.Location = New System.Drawing.Point(273, 86)
        Me.LabelGSMNOTE.Name = "LabelGSMNOTE"
        Me.LabelGSMNOTE.Size = New System.Drawing.Size(125, 12)
        Me.LabelGSMNOTE.TabIndex = 2
        Me.LabelGSMNOTE.Text = "65535时停止，大于30S"
        '
        'TextBoxGPRS
        '
        Me.TextBoxGPRS.BeepOnError = True
        Me.TextBoxGPRS.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxGPRS.Location = New System.Drawing.Point(116, 13)
        Me.TextBoxGPRS.Mask = "99999"
        Me.TextBoxGPRS.Name = "TextBoxGPRS"
        Me.TextBoxGPRS.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxGPRS.TabIndex = 4
        Me.TextBoxGPRS.Text = "60"
        Me.TextBoxGPRS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxGPRS.ValidatingType = GetType(Integer)
        '
        'ClassMyTabPageOverSpeed
        '
        Me.ClassMyTabPageOverSpeed.Controls.Add(Me.GroupBoxOverspeed)
        Me.ClassMyTabPageOverSpeed.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageOverSpeed.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageOverSpeed.Name = "ClassMyTabPageOverSpeed"
        Me.ClassMyTabPageOverSpeed.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageOverSpeed.Size = New System.Drawing.Size(474, 166)
        Me.ClassMyTabPageOverSpeed.TabIndex = 2
        Me.ClassMyTabPageOverSpeed.Text = "超速报警"
        Me.ClassMyTabPageOverSpeed.UseVisualStyleBackColor = True
        '
        'GroupBoxOverspeed
        '
        Me.GroupBoxOverspeed.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxOverspeed.BackgroundImage = CType(resources.GetObject("GroupBoxOverspeed.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxOverspeed.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxOverspeed.Controls.Add(Me.MaskedTextBoxContinueTime)
        Me.GroupBoxOverspeed.Controls.Add(Me.LabelOverSpeedContinueTime)
        Me.GroupBoxOverspeed.Controls.Add(Me.LabelOverSpeed)
        Me.GroupBoxOverspeed.Controls.Add(Me.TextBoxOverSpeed)
        Me.GroupBoxOverspeed.Controls.Add(Me.LabelOverSpeedNote)
        Me.GroupBoxOverspeed.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxOverspeed.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxOverspeed.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxOverspeed.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxOverspeed.Name = "GroupBoxOverspeed"
        Me.GroupBoxOverspeed.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxOverspeed.Size = New System.Drawing.Size(468, 100)
        Me.GroupBoxOverspeed.TabIndex = 4
        Me.GroupBoxOverspeed.TabStop = False
        Me.GroupBoxOverspeed.Text = "超速报警"
        '
        'MaskedTextBoxContinueTime
        '
        Me.MaskedTextBoxContinueTime.Location = New System.Drawing.Point(100, 42)
        Me.MaskedTextBoxContinueTime.Mask = "999"
        Me.MaskedTextBoxContinueTime.Name = "MaskedTextBoxContinueTime"
        Me.MaskedTextBoxContinueTime.Size = New System.Drawing.Size(100, 21)
        Me.MaskedTextBoxContinueTime.TabIndex = 5
        Me.MaskedTextBoxContinueTime.Text = "180"
        '
        'LabelOverSpeedContinueTime
        '
        Me.LabelOverSpeedContinueTime.AutoSize = True
        Me.LabelOverSpeedContinueTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelOverSpeedContinueTime.Location = New System.Drawing.Point(12, 49)
        Me.LabelOverSpeedContinueTime.Name = "LabelOverSpeedContinueTime"
        Me.LabelOverSpeedContinueTime.Size = New System.Drawing.Size(89, 12)
        Me.LabelOverSpeedContinueTime.TabIndex = 4
        Me.LabelOverSpeedContinueTime.Text = "持续时间(秒)："
        '
        'LabelOverSpeed
        '
        Me.LabelOverSpeed.AutoSize = True
        Me.LabelOverSpeed.BackColor = System.Drawing.Color.Transparent
        Me.LabelOverSpeed.Location = New System.Drawing.Point(10, 20)
        Me.LabelOverSpeed.Name = "LabelOverSpeed"
        Me.LabelOverSpeed.Size = New System.Drawing.Size(89, 12)
        Me.LabelOverSpeed.TabIndex = 1
        Me.LabelOverSpeed.Text = "设置超速报警："
        '
        'TextBoxOverSpeed
        '
        Me.TextBoxOverSpeed.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxOverSpeed.Location = New System.Drawing.Point(100, 15)
        Me.TextBoxOverSpeed.Mask = "99999"
        Me.TextBoxOverSpeed.Name = "TextBoxOverSpeed"
        Me.TextBoxOverSpeed.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxOverSpeed.TabIndex = 3
        Me.TextBoxOverSpeed.Text = "80"
        Me.TextBoxOverSpeed.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxOverSpeed.ValidatingType = GetType(Integer)
        '
        'LabelOverSpeedNote
        '
        Me.LabelOverSpeedNote.AutoSize = True
        Me.LabelOverSpeedNote.BackColor = System.Drawing.Color.Transparent
        Me.LabelOverSpeedNote.Location = New System.Drawing.Point(200, 20)
        Me.LabelOverSpeedNote.Name = "LabelOverSpeedNote"
        Me.LabelOverSpeedNote.Size = New System.Drawing.Size(179, 12)
        Me.LabelOverSpeedNote.TabIndex = 2
        Me.LabelOverSpeedNote.Text = "0和255表示无报警,大于0小于255"
        '
        'ClassMyTabPageSendMsg
        '
        Me.ClassMyTabPageSendMsg.Controls.Add(Me.TextBoxSendMsg)
        Me.ClassMyTabPageSendMsg.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageSendMsg.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageSendMsg.Name = "ClassMyTabPageSendMsg"
        Me.ClassMyTabPageSendMsg.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageSendMsg.Size = New System.Drawing.Size(474, 166)
    End Sub

End Class
