Partial Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

    '注意: 以下过程是 Windows Form 设计器所必需的
    '可以使用 Windows Form 设计器修改它。  请不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVehicleCtrl))
        '
        'TextBoxTaxiMsgEnd
        '
        Me.TextBoxTaxiMsgEnd.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxTaxiMsgEnd.Name = "TextBoxTaxiMsgEnd"
        Me.TextBoxTaxiMsgEnd.Size = New System.Drawing.Size(102, 21)
        Me.TextBoxTaxiMsgEnd.TabIndex = 3
        Me.TextBoxTaxiMsgEnd.Visible = False
        '
        'TextBoxTaxiPhoneNo
        '
        Me.TextBoxTaxiPhoneNo.Location = New System.Drawing.Point(224, 18)
        Me.TextBoxTaxiPhoneNo.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxTaxiPhoneNo.Name = "TextBoxTaxiPhoneNo"
        Me.TextBoxTaxiPhoneNo.Size = New System.Drawing.Size(102, 21)
        Me.TextBoxTaxiPhoneNo.TabIndex = 7
        '
        'LabelTaxiMsgTel
        '
        Me.LabelTaxiMsgTel.AutoSize = True
        Me.LabelTaxiMsgTel.BackColor = System.Drawing.Color.Transparent
        Me.LabelTaxiMsgTel.Location = New System.Drawing.Point(157, 22)
        Me.LabelTaxiMsgTel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelTaxiMsgTel.Name = "LabelTaxiMsgTel"
        Me.LabelTaxiMsgTel.Size = New System.Drawing.Size(65, 12)
        Me.LabelTaxiMsgTel.TabIndex = 6
        Me.LabelTaxiMsgTel.Text = "联系方式："
        '
        'TextBoxTaxiMsgStart
        '
        Me.TextBoxTaxiMsgStart.Location = New System.Drawing.Point(53, 18)
        Me.TextBoxTaxiMsgStart.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxTaxiMsgStart.Name = "TextBoxTaxiMsgStart"
        Me.TextBoxTaxiMsgStart.Size = New System.Drawing.Size(93, 21)
        Me.TextBoxTaxiMsgStart.TabIndex = 1
        '
        'LabelTaxiMsgStart
        '
        Me.LabelTaxiMsgStart.AutoSize = True
        Me.LabelTaxiMsgStart.BackColor = System.Drawing.Color.Transparent
        Me.LabelTaxiMsgStart.Location = New System.Drawing.Point(5, 20)
        Me.LabelTaxiMsgStart.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelTaxiMsgStart.Name = "LabelTaxiMsgStart"
        Me.LabelTaxiMsgStart.Size = New System.Drawing.Size(53, 12)
        Me.LabelTaxiMsgStart.TabIndex = 0
        Me.LabelTaxiMsgStart.Text = "出发地："
        '
        'TabPageGuaiDian
        '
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
        '
        'ComboBoxGuaiDian
        '
        Me.ComboBoxGuaiDian.FormattingEnabled = True
        Me.ComboBoxGuaiDian.Location = New System.Drawing.Point(178, 51)
        Me.ComboBoxGuaiDian.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxGuaiDian.Name = "ComboBoxGuaiDian"
        Me.ComboBoxGuaiDian.Size = New System.Drawing.Size(92, 20)
        Me.ComboBoxGuaiDian.TabIndex = 1
        '
        'LabelGuaiDian
        '
        Me.LabelGuaiDian.AutoSize = True
        Me.LabelGuaiDian.BackColor = System.Drawing.Color.Transparent
        Me.LabelGuaiDian.Location = New System.Drawing.Point(95, 54)
        Me.LabelGuaiDian.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelGuaiDian.Name = "LabelGuaiDian"
        Me.LabelGuaiDian.Size = New System.Drawing.Size(83, 12)
        Me.LabelGuaiDian.TabIndex = 0
        Me.LabelGuaiDian.Text = "拐点补传角度:"
        '
        'TabPageSendSms
        '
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
        '
        'TextBoxSMS
        '
        Me.TextBoxSMS.Location = New System.Drawing.Point(194, 45)
        Me.TextBoxSMS.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxSMS.Name = "TextBoxSMS"
        Me.TextBoxSMS.Size = New System.Drawing.Size(76, 21)
        Me.TextBoxSMS.TabIndex = 1
        '
        'TabPageCorrectTime
        '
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
        '
        'ComboBoxCorrect
        '
        Me.ComboBoxCorrect.FormattingEnabled = True
        Me.ComboBoxCorrect.Items.AddRange(New Object() {"查询时间", "设置时间"})
        Me.ComboBoxCorrect.Location = New System.Drawing.Point(192, 35)
        Me.ComboBoxCorrect.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxCorrect.Name = "ComboBoxCorrect"
        Me.ComboBoxCorrect.Size = New System.Drawing.Size(92, 20)
        Me.ComboBoxCorrect.TabIndex = 0
        Me.ComboBoxCorrect.Text = "查询时间"
        '
        'TabPageWorkSheetSet
        '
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
        '
        'UserControlWorkSheet
        '
        Me.UserControlWorkSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlWorkSheet.Location = New System.Drawing.Point(2, 2)
        Me.UserControlWorkSheet.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.UserControlWorkSheet.Name = "UserControlWorkSheet"
        Me.UserControlWorkSheet.SelectedWorkDay = 1
        Me.UserControlWorkSheet.SetMode = WindowsControlLibrary.EnumCmdCorrectTimeMode2.休眠
        Me.UserControlWorkSheet.Size = New System.Drawing.Size(470, 162)
        Me.UserControlWorkSheet.TabIndex = 0
        '
        'TabPageLongTimeWorkMode
        '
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
        '
        'UserControlLongTimeControl
        '
        Me.UserControlLongTimeControl.BackColor = System.Drawing.Color.Transparent
        Me.UserControlLongTimeControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlLongTimeControl.Location = New System.Drawing.Point(2, 2)
        Me.UserControlLongTimeControl.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.UserControlLongTimeControl.Name = "UserControlLongTimeControl"
        Me.UserControlLongTimeControl.Size = New System.Drawing.Size(470, 162)
        Me.UserControlLongTimeControl.TabIndex = 0
        '
        'TabPageLedAlert
        '
        Me.TabPageLedAlert.ForeColor = System.Drawing.Color.Black
        Me.TabPageLedAlert.Location = New System.Drawing.Point(1, 19)
        Me.TabPageLedAlert.Name = "TabPageLedAlert"
        Me.TabPageLedAlert.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageLedAlert.Size = New System.Drawing.Size(474, 166)
        Me.TabPageLedAlert.TabIndex = 48
        Me.TabPageLedAlert.Text = "LED报警"
        Me.TabPageLedAlert.UseVisualStyleBackColor = True
        '
        'ButtonParaQuery
        '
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
        '
        'CheckBoxTempControl
        '
        Me.CheckBoxTempControl.AutoSize = True
        Me.CheckBoxTempControl.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxTempControl.Location = New System.Drawing.Point(11, 109)
        Me.CheckBoxTempControl.Name = "CheckBoxTempControl"
        Me.CheckBoxTempControl.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxTempControl.TabIndex = 11
        Me.CheckBoxTempControl.Text = "临时控制"
        Me.CheckBoxTempControl.UseVisualStyleBackColor = False
        '
        'FrmVehicleCtrl
        '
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
