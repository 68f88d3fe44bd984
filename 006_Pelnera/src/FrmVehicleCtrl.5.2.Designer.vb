Partial Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVehicleCtrl))
        Me.TextBoxDstLng.Name = "TextBoxDstLng"
        Me.TextBoxDstLng.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDstLng.TabIndex = 5
        Me.TextBoxDstLng.Visible = False
        'TextBoxDepartLat
        Me.TextBoxDepartLat.Location = New System.Drawing.Point(198, 106)
        Me.TextBoxDepartLat.Name = "TextBoxDepartLat"
        Me.TextBoxDepartLat.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDepartLat.TabIndex = 4
        Me.TextBoxDepartLat.Visible = False
        'TextBoxDepartLng
        Me.TextBoxDepartLng.Location = New System.Drawing.Point(57, 107)
        Me.TextBoxDepartLng.Name = "TextBoxDepartLng"
        Me.TextBoxDepartLng.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDepartLng.TabIndex = 3
        Me.TextBoxDepartLng.Visible = False
        'YLabelDepartLng
        Me.YLabelDepartLng.AutoSize = True
        Me.YLabelDepartLng.BackColor = System.Drawing.Color.Transparent
        Me.YLabelDepartLng.Location = New System.Drawing.Point(10, 110)
        Me.YLabelDepartLng.Name = "YLabelDepartLng"
        Me.YLabelDepartLng.Size = New System.Drawing.Size(35, 12)
        Me.YLabelDepartLng.TabIndex = 2
        Me.YLabelDepartLng.Text = "起经:"
        Me.YLabelDepartLng.Visible = False
        'GroupBox3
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
        'ComboBoxTaxiMsgSex
        Me.ComboBoxTaxiMsgSex.FormattingEnabled = True
        Me.ComboBoxTaxiMsgSex.Location = New System.Drawing.Point(380, 18)
        Me.ComboBoxTaxiMsgSex.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxTaxiMsgSex.Name = "ComboBoxTaxiMsgSex"
        Me.ComboBoxTaxiMsgSex.Size = New System.Drawing.Size(70, 20)
        Me.ComboBoxTaxiMsgSex.TabIndex = 11
        'LabelTaxiMsgName
        Me.LabelTaxiMsgName.AutoSize = True
        Me.LabelTaxiMsgName.BackColor = System.Drawing.Color.Transparent
        Me.LabelTaxiMsgName.Location = New System.Drawing.Point(173, 81)
        Me.LabelTaxiMsgName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelTaxiMsgName.Name = "LabelTaxiMsgName"
        Me.LabelTaxiMsgName.Size = New System.Drawing.Size(41, 12)
        Me.LabelTaxiMsgName.TabIndex = 4
        Me.LabelTaxiMsgName.Text = "姓名："
        Me.LabelTaxiMsgName.Visible = False
        'TextBoxTaxiUserName
        Me.TextBoxTaxiUserName.Location = New System.Drawing.Point(224, 78)
        Me.TextBoxTaxiUserName.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxTaxiUserName.Name = "TextBoxTaxiUserName"
        Me.TextBoxTaxiUserName.Size = New System.Drawing.Size(93, 21)
        Me.TextBoxTaxiUserName.TabIndex = 5
        Me.TextBoxTaxiUserName.Visible = False
        'LabelTaxiMsgSex
        Me.LabelTaxiMsgSex.AutoSize = True
        Me.LabelTaxiMsgSex.BackColor = System.Drawing.Color.Transparent
        Me.LabelTaxiMsgSex.Location = New System.Drawing.Point(337, 22)
        Me.LabelTaxiMsgSex.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelTaxiMsgSex.Name = "LabelTaxiMsgSex"
        Me.LabelTaxiMsgSex.Size = New System.Drawing.Size(41, 12)
        Me.LabelTaxiMsgSex.TabIndex = 10
        Me.LabelTaxiMsgSex.Text = "性别："
        'DateTimePickerTaxiMsg
        Me.DateTimePickerTaxiMsg.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        Me.DateTimePickerTaxiMsg.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerTaxiMsg.Location = New System.Drawing.Point(53, 47)
        Me.DateTimePickerTaxiMsg.Margin = New System.Windows.Forms.Padding(2)
        Me.DateTimePickerTaxiMsg.Name = "DateTimePickerTaxiMsg"
        Me.DateTimePickerTaxiMsg.Size = New System.Drawing.Size(139, 21)
        Me.DateTimePickerTaxiMsg.TabIndex = 9
        'LabelTaxiMsgEnd
        Me.LabelTaxiMsgEnd.AutoSize = True
        Me.LabelTaxiMsgEnd.BackColor = System.Drawing.Color.Transparent
        Me.LabelTaxiMsgEnd.Location = New System.Drawing.Point(3, 81)
        Me.LabelTaxiMsgEnd.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelTaxiMsgEnd.Name = "LabelTaxiMsgEnd"
        Me.LabelTaxiMsgEnd.Size = New System.Drawing.Size(53, 12)
        Me.LabelTaxiMsgEnd.TabIndex = 2
        Me.LabelTaxiMsgEnd.Text = "目的地："
        Me.LabelTaxiMsgEnd.Visible = False
        'CheckBoxTaxiMsgYuYue
        Me.CheckBoxTaxiMsgYuYue.AutoSize = True
        Me.CheckBoxTaxiMsgYuYue.Location = New System.Drawing.Point(8, 47)
        Me.CheckBoxTaxiMsgYuYue.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxTaxiMsgYuYue.Name = "CheckBoxTaxiMsgYuYue"
        Me.CheckBoxTaxiMsgYuYue.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxTaxiMsgYuYue.TabIndex = 8
        Me.CheckBoxTaxiMsgYuYue.Text = "预约"
        'TextBoxTaxiMsgEnd
        Me.TextBoxTaxiMsgEnd.Location = New System.Drawing.Point(53, 78)
        Me.TextBoxTaxiMsgEnd.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxTaxiMsgEnd.Name = "TextBoxTaxiMsgEnd"
        Me.TextBoxTaxiMsgEnd.Size = New System.Drawing.Size(102, 21)
        Me.TextBoxTaxiMsgEnd.TabIndex = 3
        Me.TextBoxTaxiMsgEnd.Visible = False
        'TextBoxTaxiPhoneNo
        Me.TextBoxTaxiPhoneNo.Location = New System.Drawing.Point(224, 18)
        Me.TextBoxTaxiPhoneNo.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxTaxiPhoneNo.Name = "TextBoxTaxiPhoneNo"
        Me.TextBoxTaxiPhoneNo.Size = New System.Drawing.Size(102, 21)
        Me.TextBoxTaxiPhoneNo.TabIndex = 7
        'LabelTaxiMsgTel
        Me.LabelTaxiMsgTel.AutoSize = True
        Me.LabelTaxiMsgTel.BackColor = System.Drawing.Color.Transparent
        Me.LabelTaxiMsgTel.Location = New System.Drawing.Point(157, 22)
        Me.LabelTaxiMsgTel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelTaxiMsgTel.Name = "LabelTaxiMsgTel"
        Me.LabelTaxiMsgTel.Size = New System.Drawing.Size(65, 12)
        Me.LabelTaxiMsgTel.TabIndex = 6
        Me.LabelTaxiMsgTel.Text = "联系方式："
        'TextBoxTaxiMsgStart
        Me.TextBoxTaxiMsgStart.Location = New System.Drawing.Point(53, 18)
        Me.TextBoxTaxiMsgStart.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxTaxiMsgStart.Name = "TextBoxTaxiMsgStart"
        Me.TextBoxTaxiMsgStart.Size = New System.Drawing.Size(93, 21)
        Me.TextBoxTaxiMsgStart.TabIndex = 1
        'LabelTaxiMsgStart
        Me.LabelTaxiMsgStart.AutoSize = True
        Me.LabelTaxiMsgStart.BackColor = System.Drawing.Color.Transparent
        Me.LabelTaxiMsgStart.Location = New System.Drawing.Point(5, 20)
        Me.LabelTaxiMsgStart.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelTaxiMsgStart.Name = "LabelTaxiMsgStart"
        Me.LabelTaxiMsgStart.Size = New System.Drawing.Size(53, 12)
        Me.LabelTaxiMsgStart.TabIndex = 0
        Me.LabelTaxiMsgStart.Text = "出发地："
        'TabPageGuaiDian
        Me.TabPageGuaiDian.Controls.Add(Me.ComboBoxGuaiDian)
        Me.TabPageGuaiDian.Controls.Add(Me.LabelGuaiDian)
        Me.TabPageGuaiDian.ForeColor = System.Drawing.Color.Black
        Me.TabPageGuaiDian.Location = New System.Drawing.Point(1, 19)
        Me.TabPageGuaiDian.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageGuaiDian.Name = "TabPageGuaiDian"
        Me.TabPageGuaiDian.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageGuaiDian.Size = New System.Drawing.Size(474, 166)
        Me.TabPageGuaiDian.TabIndex = 43
        Me.TabPageGuaiDian.Text = "拐点补传"
        Me.TabPageGuaiDian.UseVisualStyleBackColor = True
        'ComboBoxGuaiDian
        Me.ComboBoxGuaiDian.FormattingEnabled = True
        Me.ComboBoxGuaiDian.Location = New System.Drawing.Point(178, 51)
        Me.ComboBoxGuaiDian.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxGuaiDian.Name = "ComboBoxGuaiDian"
        Me.ComboBoxGuaiDian.Size = New System.Drawing.Size(92, 20)
        Me.ComboBoxGuaiDian.TabIndex = 1
        'LabelGuaiDian
        Me.LabelGuaiDian.AutoSize = True
        Me.LabelGuaiDian.BackColor = System.Drawing.Color.Transparent
        Me.LabelGuaiDian.Location = New System.Drawing.Point(95, 54)
        Me.LabelGuaiDian.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelGuaiDian.Name = "LabelGuaiDian"
        Me.LabelGuaiDian.Size = New System.Drawing.Size(83, 12)
        Me.LabelGuaiDian.TabIndex = 0
        Me.LabelGuaiDian.Text = "拐点补传角度:"
        'TabPageSendSms
        Me.TabPageSendSms.Controls.Add(Me.TextBoxSMS)
        Me.TabPageSendSms.ForeColor = System.Drawing.Color.Black
        Me.TabPageSendSms.Location = New System.Drawing.Point(1, 19)
        Me.TabPageSendSms.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageSendSms.Name = "TabPageSendSms"
        Me.TabPageSendSms.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageSendSms.Size = New System.Drawing.Size(474, 166)
        Me.TabPageSendSms.TabIndex = 44
        Me.TabPageSendSms.Text = "发短信"
        Me.TabPageSendSms.UseVisualStyleBackColor = True
        'TextBoxSMS
        Me.TextBoxSMS.Location = New System.Drawing.Point(194, 45)
        Me.TextBoxSMS.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxSMS.Name = "TextBoxSMS"
        Me.TextBoxSMS.Size = New System.Drawing.Size(76, 21)
        Me.TextBoxSMS.TabIndex = 1
        'TabPageCorrectTime
        Me.TabPageCorrectTime.Controls.Add(Me.ComboBoxCorrect)
        Me.TabPageCorrectTime.ForeColor = System.Drawing.Color.Black
        Me.TabPageCorrectTime.Location = New System.Drawing.Point(1, 19)
        Me.TabPageCorrectTime.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageCorrectTime.Name = "TabPageCorrectTime"
        Me.TabPageCorrectTime.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageCorrectTime.Size = New System.Drawing.Size(474, 166)
        Me.TabPageCorrectTime.TabIndex = 45
        Me.TabPageCorrectTime.Text = "校时"
        Me.TabPageCorrectTime.UseVisualStyleBackColor = True
        'ComboBoxCorrect
        Me.ComboBoxCorrect.FormattingEnabled = True
        Me.ComboBoxCorrect.Items.AddRange(New Object() {"查询时间", "设置时间"})
        Me.ComboBoxCorrect.Location = New System.Drawing.Point(192, 35)
        Me.ComboBoxCorrect.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxCorrect.Name = "ComboBoxCorrect"
        Me.ComboBoxCorrect.Size = New System.Drawing.Size(92, 20)
        Me.ComboBoxCorrect.TabIndex = 0
        Me.ComboBoxCorrect.Text = "查询时间"
        'TabPageWorkSheetSet
        Me.TabPageWorkSheetSet.Controls.Add(Me.UserControlWorkSheet)
        Me.TabPageWorkSheetSet.ForeColor = System.Drawing.Color.Black
        Me.TabPageWorkSheetSet.Location = New System.Drawing.Point(1, 19)
        Me.TabPageWorkSheetSet.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageWorkSheetSet.Name = "TabPageWorkSheetSet"
        Me.TabPageWorkSheetSet.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageWorkSheetSet.Size = New System.Drawing.Size(474, 166)
        Me.TabPageWorkSheetSet.TabIndex = 46
        Me.TabPageWorkSheetSet.Text = "工作日设置"
        Me.TabPageWorkSheetSet.UseVisualStyleBackColor = True
        'UserControlWorkSheet
        Me.UserControlWorkSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlWorkSheet.Location = New System.Drawing.Point(2, 2)
        Me.UserControlWorkSheet.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.UserControlWorkSheet.Name = "UserControlWorkSheet"
        Me.UserControlWorkSheet.SelectedWorkDay = 1
        Me.UserControlWorkSheet.SetMode = WindowsControlLibrary.EnumCmdCorrectTimeMode2.[Default]
        Me.UserControlWorkSheet.Size = New System.Drawing.Size(470, 162)
        Me.UserControlWorkSheet.TabIndex = 0
        'TabPageLongTimeWorkMode
        Me.TabPageLongTimeWorkMode.Controls.Add(Me.UserControlLongTimeControl)
        Me.TabPageLongTimeWorkMode.ForeColor = System.Drawing.Color.Black
        Me.TabPageLongTimeWorkMode.Location = New System.Drawing.Point(1, 19)
        Me.TabPageLongTimeWorkMode.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageLongTimeWorkMode.Name = "TabPageLongTimeWorkMode"
        Me.TabPageLongTimeWorkMode.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageLongTimeWorkMode.Size = New System.Drawing.Size(474, 166)
        Me.TabPageLongTimeWorkMode.TabIndex = 47
        Me.TabPageLongTimeWorkMode.Text = "长待机工作模式"
        Me.TabPageLongTimeWorkMode.UseVisualStyleBackColor = True
        'UserControlLongTimeControl
        Me.UserControlLongTimeControl.BackColor = System.Drawing.Color.Transparent
        Me.UserControlLongTimeControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlLongTimeControl.Location = New System.Drawing.Point(2, 2)
        Me.UserControlLongTimeControl.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.UserControlLongTimeControl.Name = "UserControlLongTimeControl"
        Me.UserControlLongTimeControl.Size = New System.Drawing.Size(470, 162)
        Me.UserControlLongTimeControl.TabIndex = 0
        'TabPageLedAlert
        Me.TabPageLedAlert.ForeColor = System.Drawing.Color.Black
        Me.TabPageLedAlert.Location = New System.Drawing.Point(1, 19)
        Me.TabPageLedAlert.Name = "TabPageLedAlert"
        Me.TabPageLedAlert.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageLedAlert.Size = New System.Drawing.Size(474, 166)
        Me.TabPageLedAlert.TabIndex = 48
        Me.TabPageLedAlert.Text = "LED报警"
        Me.TabPageLedAlert.UseVisualStyleBackColor = True
        'ButtonParaQuery
        Me.ButtonParaQuery.BackColor = System.Drawing.Color.Transparent
        Me.ButtonParaQuery.BackgroundImage = CType(resources.GetObject("ButtonParaQuery.BackgroundImage"), System.Drawing.Image)
        Me.ButtonParaQuery.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonParaQuery.FlatAppearance.BorderSize = 0
        Me.ButtonParaQuery.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonParaQuery.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonParaQuery.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonParaQuery.ForeColor = System.Drawing.Color.Black
        Me.ButtonParaQuery.Location = New System.Drawing.Point(184, 192)
        Me.ButtonParaQuery.Name = "ButtonParaQuery"
        Me.ButtonParaQuery.Size = New System.Drawing.Size(68, 24)
        Me.ButtonParaQuery.TabIndex = 9
        Me.ButtonParaQuery.Text = "确定"
        Me.ButtonParaQuery.UseVisualStyleBackColor = False
        'FrmVehicleCtrl
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(698, 455)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "FrmVehicleCtrl"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "终端命令"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TabControlCmdSelect.ResumeLayout(False)
        Me.ClassMyTabPageCustomCmd.ResumeLayout(False)
        Me.GroupBoxCmd.ResumeLayout(False)
        Me.GroupBoxCmd.PerformLayout()
        Me.ClassMyTabPageCameraCmd.ResumeLayout(False)
        Me.GroupBoxCameraCmdList.ResumeLayout(False)
        Me.GroupBoxCameraCmdList.PerformLayout()
        Me.GroupBoxAutoTake.ResumeLayout(False)
        Me.GroupBoxAutoTake.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TabControlCmdPara.ResumeLayout(False)
        Me.ClassMyTabPageParaQuery.ResumeLayout(False)
        Me.GroupBoxParaQuery.ResumeLayout(False)
        Me.GroupBoxParaQuery.PerformLayout()
        Me.ClassMyTabPageSetInterval.ResumeLayout(False)
        Me.ClassMyTabPageSetInterval.PerformLayout()
        Me.GroupBoxInterval.ResumeLayout(False)
        Me.GroupBoxInterval.PerformLayout()
        Me.ClassMyTabPageOverSpeed.ResumeLayout(False)
        Me.GroupBoxOverspeed.ResumeLayout(False)
        Me.GroupBoxOverspeed.PerformLayout()
        Me.ClassMyTabPageSendMsg.ResumeLayout(False)
        Me.ClassMyTabPageSendMsg.PerformLayout()
        Me.ClassMyTabPageCut.ResumeLayout(False)
        Me.GroupBoxCut.ResumeLayout(False)
        Me.GroupBoxCut.PerformLayout()
        Me.ClassMyTabPageModifyMsg.ResumeLayout(False)
        Me.GroupBoxModiMsg.ResumeLayout(False)
        Me.GroupBoxModiMsg.PerformLayout()
        CType(Me.NumericUpDownGroupNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageModifyID.ResumeLayout(False)
        Me.ClassMyTabPageModifyID.PerformLayout()
        Me.ClassMyTabPageModifyIP.ResumeLayout(False)
        Me.ClassMyTabPageModifyIP.PerformLayout()
        Me.ClassMyTabPageStopAlert.ResumeLayout(False)
        Me.ClassMyTabPageStopAlert.PerformLayout()
        Me.ClassMyTabPageSleep.ResumeLayout(False)
        Me.ClassMyTabPageSleep.PerformLayout()
        Me.ClassMyTabPageListen.ResumeLayout(False)
        Me.ClassMyTabPageListen.PerformLayout()
        Me.ClassMyTabPageTakePhoto.ResumeLayout(False)
        Me.GroupBoxTakePhoto.ResumeLayout(False)
        Me.GroupBoxTakePhoto.PerformLayout()
        Me.ClassMyTabPageReadPhoto.ResumeLayout(False)
        Me.GroupBoxReadPhoto.ResumeLayout(False)
        Me.GroupBoxReadPhoto.PerformLayout()
        Me.ClassMyTabPageLight.ResumeLayout(False)
        Me.ClassMyTabPageLight.PerformLayout()
        CType(Me.NumericUpDownLight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageContrast.ResumeLayout(False)
        Me.ClassMyTabPageContrast.PerformLayout()
        CType(Me.NumericUpDownContrast, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageSaturation.ResumeLayout(False)
        Me.ClassMyTabPageSaturation.PerformLayout()
        CType(Me.NumericUpDownSaturation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPagePhotoColor.ResumeLayout(False)
        Me.ClassMyTabPagePhotoColor.PerformLayout()
        CType(Me.NumericUpDownPhotoColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageCompressMode.ResumeLayout(False)
        Me.GroupBoxCompress.ResumeLayout(False)
        Me.GroupBoxCompress.PerformLayout()
        Me.ClassMyTabPageMsg.ResumeLayout(False)
        Me.GroupBoxTouChuan.ResumeLayout(False)
        Me.GroupBoxTouChuan.PerformLayout()
        Me.ClassMyTabPageAutoTake.ResumeLayout(False)
        Me.GroupBoxAutoPhoto.ResumeLayout(False)
        Me.GroupBoxAutoPhoto.PerformLayout()
        Me.GroupBoxAutoTakeSel.ResumeLayout(False)
        Me.GroupBoxAutoTakeSel.PerformLayout()
        Me.ClassMyTabPageTTS.ResumeLayout(False)
        Me.ClassMyTabPageTTS.PerformLayout()
        Me.ClassMyTabPageACCAlert.ResumeLayout(False)
        Me.GroupBoxACCAlert.ResumeLayout(False)
        Me.GroupBoxACCAlert.PerformLayout()
        Me.ClassMyTabPageTransMode.ResumeLayout(False)
        Me.GroupBoxTransMode.ResumeLayout(False)
        Me.GroupBoxTransMode.PerformLayout()
        CType(Me.NumericUpDownModeSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageDistance.ResumeLayout(False)
        Me.GroupBoxDis.ResumeLayout(False)
        Me.GroupBoxDis.PerformLayout()
        Me.ClassMyTabPagePhoneSet.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.NumericUpDownStorePos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageChannelAlert.ResumeLayout(False)
        Me.ClassMyTabPageChannelAlert.PerformLayout()
        CType(Me.NumericUpDownContinueTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownChannelNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageOilAlert.ResumeLayout(False)
        Me.GroupBoxOilAlert.ResumeLayout(False)
        Me.GroupBoxOilAlert.PerformLayout()
        CType(Me.NumericUpDownOilAlertValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageWeiYiAlert.ResumeLayout(False)
        Me.ClassMyTabPageWeiYiAlert.PerformLayout()
        Me.ClassMyTabPageDriveLongTime.ResumeLayout(False)
        Me.GroupBoxDriveLongTime.ResumeLayout(False)
        Me.GroupBoxDriveLongTime.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ClassMyTabPageLowSpeedAlert.ResumeLayout(False)
        Me.ClassMyTabPageLowSpeedAlert.PerformLayout()
        Me.ClassMyTabPageSetDistance.ResumeLayout(False)
        Me.GroupBoxSetDistance.ResumeLayout(False)
        Me.GroupBoxSetDistance.PerformLayout()
        Me.ClassMyTabPageComControl.ResumeLayout(False)
        Me.ClassMyTabPageComControl.PerformLayout()
        Me.ClassMyTabPageTaxiMsg.ResumeLayout(False)
        Me.ClassMyTabPageTaxiMsg.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPageGuaiDian.ResumeLayout(False)
        Me.TabPageGuaiDian.PerformLayout()
        Me.TabPageSendSms.ResumeLayout(False)
        Me.TabPageSendSms.PerformLayout()
        Me.TabPageCorrectTime.ResumeLayout(False)
        Me.TabPageWorkSheetSet.ResumeLayout(False)
        Me.TabPageLongTimeWorkMode.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
