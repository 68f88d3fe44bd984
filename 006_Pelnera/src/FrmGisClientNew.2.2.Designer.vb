Partial Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGisClientNew))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        '
        'DataGridViewMsgList
        '
        Me.DataGridViewMsgList.ContextMenuStrip = Me.ContextMenuStripCommon
        Me.DataGridViewMsgList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewMsgList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridViewMsgList.EnableHeadersVisualStyles = False
        Me.DataGridViewMsgList.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewMsgList.Location = New System.Drawing.Point(3, 35)
        Me.DataGridViewMsgList.Name = "DataGridViewMsgList"
        Me.DataGridViewMsgList.RowHeadersWidth = 60
        Me.DataGridViewMsgList.RowTemplate.Height = 23
        Me.DataGridViewMsgList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewMsgList.Size = New System.Drawing.Size(1115, 127)
        Me.DataGridViewMsgList.TabIndex = 0
        '
        'ColumnVehicleNo
        '
        Me.ColumnVehicleNo.HeaderText = "车牌号"
        Me.ColumnVehicleNo.Name = "ColumnVehicleNo"
        '
        'ColumnMsgContent
        '
        Me.ColumnMsgContent.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColumnMsgContent.HeaderText = "消息内容"
        Me.ColumnMsgContent.Name = "ColumnMsgContent"
        '
        'ColumnRecTime
        '
        Me.ColumnRecTime.HeaderText = "接收时间"
        Me.ColumnRecTime.Name = "ColumnRecTime"
        '
        'TabPageAlert
        '
        Me.TabPageAlert.Controls.Add(Me.Panel3)
        Me.TabPageAlert.ForeColor = System.Drawing.Color.Black
        Me.TabPageAlert.Location = New System.Drawing.Point(1, 19)
        Me.TabPageAlert.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageAlert.Name = "TabPageAlert"
        Me.TabPageAlert.Size = New System.Drawing.Size(1123, 167)
        Me.TabPageAlert.TabIndex = 9
        Me.TabPageAlert.Text = "报警信息"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Controls.Add(Me.TableLayoutPanelAlert)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel3.Size = New System.Drawing.Size(1123, 167)
        Me.Panel3.TabIndex = 3
        '
        'TableLayoutPanelAlert
        '
        Me.TableLayoutPanelAlert.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelAlert.ColumnCount = 1
        Me.TableLayoutPanelAlert.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelAlert.Controls.Add(Me.DataGridViewAlertMsg, 0, 1)
        Me.TableLayoutPanelAlert.Controls.Add(Me.GroupBox3, 0, 0)
        Me.TableLayoutPanelAlert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelAlert.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanelAlert.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanelAlert.Name = "TableLayoutPanelAlert"
        Me.TableLayoutPanelAlert.RowCount = 2
        Me.TableLayoutPanelAlert.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanelAlert.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelAlert.Size = New System.Drawing.Size(1121, 165)
        Me.TableLayoutPanelAlert.TabIndex = 3
        '
        'DataGridViewAlertMsg
        '
        Me.DataGridViewAlertMsg.AllowUserToAddRows = False
        Me.DataGridViewAlertMsg.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.DataGridViewAlertMsg.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewAlertMsg.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewAlertMsg.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewAlertMsg.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewAlertMsg.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnVehicleNOAlert, Me.ColumnAlertInfo, Me.ColumnAlertTime, Me.ColumnLongtitude, Me.ColumnLatitude, Me.ColumnAlertIsBatched, Me.ColumnAlertWhoBatch, Me.ColumnAlertBatchDate, Me.ColumnAlertBatchDetails, Me.ColumnAlertCsn, Me.ColumnWhyAlert, Me.ColumnAlertBatch})
        Me.DataGridViewAlertMsg.ContextMenuStrip = Me.ContextMenuStripCommon
        Me.DataGridViewAlertMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewAlertMsg.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridViewAlertMsg.EnableHeadersVisualStyles = False
        Me.DataGridViewAlertMsg.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewAlertMsg.Location = New System.Drawing.Point(3, 35)
        Me.DataGridViewAlertMsg.Name = "DataGridViewAlertMsg"
        Me.DataGridViewAlertMsg.RowHeadersWidth = 60
        Me.DataGridViewAlertMsg.RowTemplate.Height = 23
        Me.DataGridViewAlertMsg.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewAlertMsg.Size = New System.Drawing.Size(1115, 127)
        Me.DataGridViewAlertMsg.TabIndex = 0
        '
        'ColumnVehicleNOAlert
        '
        Me.ColumnVehicleNOAlert.HeaderText = "车牌号"
        Me.ColumnVehicleNOAlert.Name = "ColumnVehicleNOAlert"
        '
        'ColumnAlertInfo
        '
        Me.ColumnAlertInfo.HeaderText = "报警信息"
        Me.ColumnAlertInfo.Name = "ColumnAlertInfo"
        '
        'ColumnAlertTime
        '
        Me.ColumnAlertTime.HeaderText = "报警时间"
        Me.ColumnAlertTime.Name = "ColumnAlertTime"
        '
        'ColumnLongtitude
        '
        Me.ColumnLongtitude.HeaderText = "经度"
        Me.ColumnLongtitude.Name = "ColumnLongtitude"
        '
        'ColumnLatitude
        '
        Me.ColumnLatitude.HeaderText = "纬度"
        Me.ColumnLatitude.Name = "ColumnLatitude"
        '
        'ColumnAlertIsBatched
        '
        Me.ColumnAlertIsBatched.HeaderText = "是否处理"
        Me.ColumnAlertIsBatched.Name = "ColumnAlertIsBatched"
        Me.ColumnAlertIsBatched.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnAlertIsBatched.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'ColumnAlertWhoBatch
        '
        Me.ColumnAlertWhoBatch.HeaderText = "处理人"
        Me.ColumnAlertWhoBatch.Name = "ColumnAlertWhoBatch"
        '
        'ColumnAlertBatchDate
        '
        Me.ColumnAlertBatchDate.HeaderText = "处理时间"
        Me.ColumnAlertBatchDate.Name = "ColumnAlertBatchDate"
        '
        'ColumnAlertBatchDetails
        '
        Me.ColumnAlertBatchDetails.HeaderText = "处理信息"
        Me.ColumnAlertBatchDetails.Name = "ColumnAlertBatchDetails"
        '
        'ColumnAlertCsn
        '
        Me.ColumnAlertCsn.HeaderText = "处理中心"
        Me.ColumnAlertCsn.Name = "ColumnAlertCsn"
        '
        'ColumnWhyAlert
        '
        Me.ColumnWhyAlert.HeaderText = "报警原因"
        Me.ColumnWhyAlert.Name = "ColumnWhyAlert"
        '
        'ColumnAlertBatch
        '
        Me.ColumnAlertBatch.HeaderText = "处理"
        Me.ColumnAlertBatch.Name = "ColumnAlertBatch"
        Me.ColumnAlertBatch.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnAlertBatch.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.BackgroundImage = CType(resources.GetObject("GroupBox3.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBox3.Controls.Add(Me.CheckBoxShowAlertBox)
        Me.GroupBox3.Controls.Add(Me.LabelOverSpeed)
        Me.GroupBox3.Controls.Add(Me.LabelZoneOut)
        Me.GroupBox3.Controls.Add(Me.ButtonAlertMsgDownload)
        Me.GroupBox3.Controls.Add(Me.LabelLowSpeed)
        Me.GroupBox3.Controls.Add(Me.UserControlDateTimePickerAlertMsg)
        Me.GroupBox3.Controls.Add(Me.LabelCutOff)
        Me.GroupBox3.Controls.Add(Me.LabelPathAway)
        Me.GroupBox3.Controls.Add(Me.LabelLongTimeStop)
        Me.GroupBox3.Controls.Add(Me.LabelPilaojiashi)
        Me.GroupBox3.Controls.Add(Me.LabelZoneIn)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.ForeColor = System.Drawing.Color.Black
        Me.GroupBox3.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(1117, 28)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        '
        'CheckBoxShowAlertBox
        '
        Me.CheckBoxShowAlertBox.AutoSize = True
        Me.CheckBoxShowAlertBox.Location = New System.Drawing.Point(536, 8)
        Me.CheckBoxShowAlertBox.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxShowAlertBox.Name = "CheckBoxShowAlertBox"
        Me.CheckBoxShowAlertBox.Size = New System.Drawing.Size(84, 16)
        Me.CheckBoxShowAlertBox.TabIndex = 9
        Me.CheckBoxShowAlertBox.Text = "弹出报警框"
        Me.CheckBoxShowAlertBox.UseVisualStyleBackColor = True
        '
        'LabelOverSpeed
        '
        Me.LabelOverSpeed.AutoSize = True
        Me.LabelOverSpeed.BackColor = System.Drawing.Color.Transparent
        Me.LabelOverSpeed.Location = New System.Drawing.Point(982, 17)
        Me.LabelOverSpeed.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelOverSpeed.Name = "LabelOverSpeed"
        Me.LabelOverSpeed.Size = New System.Drawing.Size(41, 12)
        Me.LabelOverSpeed.TabIndex = 8
        Me.LabelOverSpeed.Text = "Label1"
        '
        'LabelZoneOut
        '
        Me.LabelZoneOut.AutoSize = True
        Me.LabelZoneOut.BackColor = System.Drawing.Color.Transparent
        Me.LabelZoneOut.Location = New System.Drawing.Point(902, 17)
        Me.LabelZoneOut.Name = "LabelZoneOut"
        Me.LabelZoneOut.Size = New System.Drawing.Size(41, 12)
        Me.LabelZoneOut.TabIndex = 7
        Me.LabelZoneOut.Text = "Label1"
        '
        'ButtonAlertMsgDownload
        '
        Me.ButtonAlertMsgDownload.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAlertMsgDownload.BackColor = System.Drawing.Color.Transparent
        Me.ButtonAlertMsgDownload.BackgroundImage = CType(resources.GetObject("ButtonAlertMsgDownload.BackgroundImage"), System.Drawing.Image)
        Me.ButtonAlertMsgDownload.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonAlertMsgDownload.FlatAppearance.BorderSize = 0
        Me.ButtonAlertMsgDownload.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonAlertMsgDownload.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonAlertMsgDownload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAlertMsgDownload.ForeColor = System.Drawing.Color.Black
        Me.ButtonAlertMsgDownload.Location = New System.Drawing.Point(463, 2)
        Me.ButtonAlertMsgDownload.Name = "ButtonAlertMsgDownload"
        Me.ButtonAlertMsgDownload.Size = New System.Drawing.Size(68, 24)
        Me.ButtonAlertMsgDownload.TabIndex = 4
        Me.ButtonAlertMsgDownload.Text = "下载"
        Me.ButtonAlertMsgDownload.UseVisualStyleBackColor = False
        '
        'LabelLowSpeed
        '
        Me.LabelLowSpeed.AutoSize = True
        Me.LabelLowSpeed.BackColor = System.Drawing.Color.Transparent
        Me.LabelLowSpeed.Location = New System.Drawing.Point(833, 16)
        Me.LabelLowSpeed.Name = "LabelLowSpeed"
        Me.LabelLowSpeed.Size = New System.Drawing.Size(41, 12)
        Me.LabelLowSpeed.TabIndex = 6
        Me.LabelLowSpeed.Text = "Label1"
        '
        'UserControlDateTimePickerAlertMsg
        '
        Me.UserControlDateTimePickerAlertMsg.EndTime = New Date(2017, 5, 5, 23, 59, 59, 0)
        Me.UserControlDateTimePickerAlertMsg.EndTimeString = "到2017年05月05日23时59分结束"
        Me.UserControlDateTimePickerAlertMsg.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDateTimePickerAlertMsg.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerAlertMsg.Name = "UserControlDateTimePickerAlertMsg"
        Me.UserControlDateTimePickerAlertMsg.ReportTotalString = "报表时间为：2017年05月05日，报表数据从2017年05月05日00时00分开始到2017年05月05日23时59分结束"
        Me.UserControlDateTimePickerAlertMsg.Size = New System.Drawing.Size(458, 32)
        Me.UserControlDateTimePickerAlertMsg.StartTime = New Date(2017, 5, 5, 0, 0, 1, 0)
        Me.UserControlDateTimePickerAlertMsg.StartTimeString = "从2017年05月05日00时00分开始"
        Me.UserControlDateTimePickerAlertMsg.TabIndex = 5
        '
        'LabelCutOff
        '
        Me.LabelCutOff.AutoSize = True
        Me.LabelCutOff.BackColor = System.Drawing.Color.Transparent
        Me.LabelCutOff.Location = New System.Drawing.Point(776, 14)
        Me.LabelCutOff.Name = "LabelCutOff"
        Me.LabelCutOff.Size = New System.Drawing.Size(41, 12)
        Me.LabelCutOff.TabIndex = 5
        Me.LabelCutOff.Text = "Label1"
        '
        'LabelPathAway
        '
        Me.LabelPathAway.BackColor = System.Drawing.Color.Transparent
        Me.LabelPathAway.Location = New System.Drawing.Point(606, 10)
        Me.LabelPathAway.Name = "LabelPathAway"
        Me.LabelPathAway.Size = New System.Drawing.Size(100, 23)
        Me.LabelPathAway.TabIndex = 1
        Me.LabelPathAway.Text = "Label1"
        '
        'LabelLongTimeStop
        '
        Me.LabelLongTimeStop.AutoSize = True
        Me.LabelLongTimeStop.BackColor = System.Drawing.Color.Transparent
        Me.LabelLongTimeStop.Location = New System.Drawing.Point(729, 14)
        Me.LabelLongTimeStop.Name = "LabelLongTimeStop"
        Me.LabelLongTimeStop.Size = New System.Drawing.Size(41, 12)
        Me.LabelLongTimeStop.TabIndex = 4
        Me.LabelLongTimeStop.Text = "Label1"
        '
        'LabelPilaojiashi
        '
        Me.LabelPilaojiashi.BackColor = System.Drawing.Color.Transparent
        Me.LabelPilaojiashi.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabelPilaojiashi.ForeColor = System.Drawing.SystemColors.Desktop
        Me.LabelPilaojiashi.Location = New System.Drawing.Point(550, 11)
        Me.LabelPilaojiashi.Name = "LabelPilaojiashi"
        Me.LabelPilaojiashi.Size = New System.Drawing.Size(50, 20)
        Me.LabelPilaojiashi.TabIndex = 0
        Me.LabelPilaojiashi.Text = "○"
        '
        'LabelZoneIn
        '
        Me.LabelZoneIn.AutoSize = True
        Me.LabelZoneIn.BackColor = System.Drawing.Color.Transparent
        Me.LabelZoneIn.Location = New System.Drawing.Point(664, 14)
        Me.LabelZoneIn.Name = "LabelZoneIn"
        Me.LabelZoneIn.Size = New System.Drawing.Size(41, 12)
        Me.LabelZoneIn.TabIndex = 3
        Me.LabelZoneIn.Text = "Label1"
        '
        'ClassMyTabPageCmdLogList
        '
        Me.ClassMyTabPageCmdLogList.Controls.Add(Me.Panel4)
        Me.ClassMyTabPageCmdLogList.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageCmdLogList.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageCmdLogList.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageCmdLogList.Name = "ClassMyTabPageCmdLogList"
        Me.ClassMyTabPageCmdLogList.Size = New System.Drawing.Size(1123, 167)
        Me.ClassMyTabPageCmdLogList.TabIndex = 8
        Me.ClassMyTabPageCmdLogList.Text = "命令日志"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.Controls.Add(Me.TableLayoutPanelCmdLog)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel4.Size = New System.Drawing.Size(1123, 167)
        Me.Panel4.TabIndex = 4
        '
        'TableLayoutPanelCmdLog
        '
        Me.TableLayoutPanelCmdLog.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelCmdLog.ColumnCount = 1
        Me.TableLayoutPanelCmdLog.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelCmdLog.Controls.Add(Me.DataGridViewCmdLogList, 0, 1)
        Me.TableLayoutPanelCmdLog.Controls.Add(Me.GroupBox4, 0, 0)
        Me.TableLayoutPanelCmdLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelCmdLog.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanelCmdLog.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanelCmdLog.Name = "TableLayoutPanelCmdLog"
        Me.TableLayoutPanelCmdLog.RowCount = 2
        Me.TableLayoutPanelCmdLog.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanelCmdLog.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelCmdLog.Size = New System.Drawing.Size(1121, 165)
        Me.TableLayoutPanelCmdLog.TabIndex = 2
        '
        'DataGridViewCmdLogList
        '
        Me.DataGridViewCmdLogList.AllowUserToAddRows = False
        Me.DataGridViewCmdLogList.AllowUserToDeleteRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.AliceBlue
        Me.DataGridViewCmdLogList.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewCmdLogList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewCmdLogList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridViewCmdLogList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewCmdLogList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnLogTime, Me.ColumnLogContent})
        Me.DataGridViewCmdLogList.ContextMenuStrip = Me.ContextMenuStripCommon
        Me.DataGridViewCmdLogList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewCmdLogList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridViewCmdLogList.EnableHeadersVisualStyles = False
        Me.DataGridViewCmdLogList.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewCmdLogList.Location = New System.Drawing.Point(3, 35)
        Me.DataGridViewCmdLogList.Name = "DataGridViewCmdLogList"
        Me.DataGridViewCmdLogList.RowHeadersWidth = 60
        Me.DataGridViewCmdLogList.RowTemplate.Height = 23
        Me.DataGridViewCmdLogList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewCmdLogList.Size = New System.Drawing.Size(1115, 127)
        Me.DataGridViewCmdLogList.TabIndex = 0
        '
        'ColumnLogTime
        '
        Me.ColumnLogTime.HeaderText = "时间"
        Me.ColumnLogTime.Name = "ColumnLogTime"
        '
        'ColumnLogContent
        '
        Me.ColumnLogContent.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColumnLogContent.HeaderText = "操作内容"
        Me.ColumnLogContent.Name = "ColumnLogContent"
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.BackgroundImage = CType(resources.GetObject("GroupBox4.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBox4.Controls.Add(Me.CheckBoxShowPhotoDetails)
        Me.GroupBox4.Controls.Add(Me.ButtonOprLogDownLoad)
        Me.GroupBox4.Controls.Add(Me.UserControlDateTimePickerCmdOpr)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.ForeColor = System.Drawing.Color.Black
        Me.GroupBox4.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(1117, 28)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        '
        'CheckBoxShowPhotoDetails
        '
        Me.CheckBoxShowPhotoDetails.AutoSize = True
        Me.CheckBoxShowPhotoDetails.Location = New System.Drawing.Point(551, 10)
        Me.CheckBoxShowPhotoDetails.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxShowPhotoDetails.Name = "CheckBoxShowPhotoDetails"
        Me.CheckBoxShowPhotoDetails.Size = New System.Drawing.Size(120, 16)
        Me.CheckBoxShowPhotoDetails.TabIndex = 6
        Me.CheckBoxShowPhotoDetails.Text = "显示详细拍照信息"
        '
        'ButtonOprLogDownLoad
        '
        Me.ButtonOprLogDownLoad.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOprLogDownLoad.BackColor = System.Drawing.Color.Transparent
        Me.ButtonOprLogDownLoad.BackgroundImage = CType(resources.GetObject("ButtonOprLogDownLoad.BackgroundImage"), System.Drawing.Image)
        Me.ButtonOprLogDownLoad.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonOprLogDownLoad.FlatAppearance.BorderSize = 0
        Me.ButtonOprLogDownLoad.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonOprLogDownLoad.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonOprLogDownLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOprLogDownLoad.ForeColor = System.Drawing.Color.Black
        Me.ButtonOprLogDownLoad.Location = New System.Drawing.Point(471, 2)
        Me.ButtonOprLogDownLoad.Name = "ButtonOprLogDownLoad"
        Me.ButtonOprLogDownLoad.Size = New System.Drawing.Size(68, 24)
        Me.ButtonOprLogDownLoad.TabIndex = 4
        Me.ButtonOprLogDownLoad.Text = "下载"
        Me.ButtonOprLogDownLoad.UseVisualStyleBackColor = False
        '
        'UserControlDateTimePickerCmdOpr
        '
        Me.UserControlDateTimePickerCmdOpr.EndTime = New Date(2017, 5, 5, 23, 59, 59, 0)
        Me.UserControlDateTimePickerCmdOpr.EndTimeString = "到2017年05月05日23时59分结束"
        Me.UserControlDateTimePickerCmdOpr.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDateTimePickerCmdOpr.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerCmdOpr.Name = "UserControlDateTimePickerCmdOpr"
        Me.UserControlDateTimePickerCmdOpr.ReportTotalString = "报表时间为：2017年05月05日，报表数据从2017年05月05日00时00分开始到2017年05月05日23时59分结束"
        Me.UserControlDateTimePickerCmdOpr.Size = New System.Drawing.Size(464, 32)
        Me.UserControlDateTimePickerCmdOpr.StartTime = New Date(2017, 5, 5, 0, 0, 1, 0)
        Me.UserControlDateTimePickerCmdOpr.StartTimeString = "从2017年05月05日00时00分开始"
        Me.UserControlDateTimePickerCmdOpr.TabIndex = 5
        '
        'ClassMyTabPageSystemLog
        '
        Me.ClassMyTabPageSystemLog.Controls.Add(Me.Panel5)
        Me.ClassMyTabPageSystemLog.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageSystemLog.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageSystemLog.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageSystemLog.Name = "ClassMyTabPageSystemLog"
        Me.ClassMyTabPageSystemLog.Size = New System.Drawing.Size(1123, 167)
        Me.ClassMyTabPageSystemLog.TabIndex = 7
        Me.ClassMyTabPageSystemLog.Text = "系统日志"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Transparent
        Me.Panel5.Controls.Add(Me.DataGridViewSystemLog)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel5.Size = New System.Drawing.Size(1123, 167)
        Me.Panel5.TabIndex = 5
        '
        'DataGridViewSystemLog
        '
        Me.DataGridViewSystemLog.AllowUserToAddRows = False
        Me.DataGridViewSystemLog.AllowUserToDeleteRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.AliceBlue
        Me.DataGridViewSystemLog.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewSystemLog.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewSystemLog.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewSystemLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewSystemLog.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnTime, Me.ColumnOperateContent})
        Me.DataGridViewSystemLog.ContextMenuStrip = Me.ContextMenuStripCommon
        Me.DataGridViewSystemLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewSystemLog.EnableHeadersVisualStyles = False
        Me.DataGridViewSystemLog.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewSystemLog.Location = New System.Drawing.Point(1, 1)
        Me.DataGridViewSystemLog.Name = "DataGridViewSystemLog"
        Me.DataGridViewSystemLog.RowHeadersWidth = 60
        Me.DataGridViewSystemLog.RowTemplate.Height = 23
        Me.DataGridViewSystemLog.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewSystemLog.Size = New System.Drawing.Size(1121, 165)
        Me.DataGridViewSystemLog.TabIndex = 0
        '
        'ColumnTime
        '
        Me.ColumnTime.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnTime.HeaderText = "时间"
        Me.ColumnTime.Name = "ColumnTime"
        Me.ColumnTime.Width = 120
        '
        'ColumnOperateContent
        '
        Me.ColumnOperateContent.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColumnOperateContent.HeaderText = "内容"
        Me.ColumnOperateContent.Name = "ColumnOperateContent"
        '
        'ClassMyTabPageFocusOne
        '
        Me.ClassMyTabPageFocusOne.Controls.Add(Me.Panel6)
        Me.ClassMyTabPageFocusOne.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageFocusOne.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageFocusOne.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageFocusOne.Name = "ClassMyTabPageFocusOne"
        Me.ClassMyTabPageFocusOne.Size = New System.Drawing.Size(1123, 167)
        Me.ClassMyTabPageFocusOne.TabIndex = 6
        Me.ClassMyTabPageFocusOne.Text = "集中显示"
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.Transparent
        Me.Panel6.Controls.Add(Me.DataGridViewFocusOne)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel6.Size = New System.Drawing.Size(1123, 167)
        Me.Panel6.TabIndex = 6
        '
        'ClassMyTabPageBaoYang
        '
        Me.ClassMyTabPageBaoYang.Controls.Add(Me.Panel7)
        Me.ClassMyTabPageBaoYang.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageBaoYang.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageBaoYang.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageBaoYang.Name = "ClassMyTabPageBaoYang"
        Me.ClassMyTabPageBaoYang.Size = New System.Drawing.Size(1123, 167)
        Me.ClassMyTabPageBaoYang.TabIndex = 5
        Me.ClassMyTabPageBaoYang.Text = "车辆保养"
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.Transparent
        Me.Panel7.Controls.Add(Me.DataGridViewBaoYang)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel7.Size = New System.Drawing.Size(1123, 167)
        Me.Panel7.TabIndex = 7
        '
        'DataGridViewBaoYang
        '
        Me.DataGridViewBaoYang.AllowUserToAddRows = False
        Me.DataGridViewBaoYang.AllowUserToDeleteRows = False
        Me.DataGridViewBaoYang.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewBaoYang.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridViewBaoYang.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewBaoYang.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnVno, Me.ColumnDistanceTips, Me.ColumnBatchTime, Me.ColumnIsBatch, Me.ColumnBatchCmd, Me.ColumnDistance})
        Me.DataGridViewBaoYang.ContextMenuStrip = Me.ContextMenuStripCommon
        Me.DataGridViewBaoYang.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewBaoYang.EnableHeadersVisualStyles = False
        Me.DataGridViewBaoYang.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewBaoYang.Location = New System.Drawing.Point(1, 1)
        Me.DataGridViewBaoYang.Name = "DataGridViewBaoYang"
        Me.DataGridViewBaoYang.RowTemplate.Height = 23
        Me.DataGridViewBaoYang.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewBaoYang.Size = New System.Drawing.Size(1121, 165)
        Me.DataGridViewBaoYang.TabIndex = 0
        '
        'ColumnVno
        '
        Me.ColumnVno.HeaderText = "车牌号"
        Me.ColumnVno.Name = "ColumnVno"
        '
        'ColumnDistanceTips
        '
        Me.ColumnDistanceTips.HeaderText = "提示"
        Me.ColumnDistanceTips.Name = "ColumnDistanceTips"
        '
        'ColumnBatchTime
        '
        Me.ColumnBatchTime.HeaderText = "处理日期"
        Me.ColumnBatchTime.Name = "ColumnBatchTime"
        Me.ColumnBatchTime.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'ColumnIsBatch
        '
        Me.ColumnIsBatch.HeaderText = "是否处理"
        Me.ColumnIsBatch.Name = "ColumnIsBatch"
        Me.ColumnIsBatch.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnIsBatch.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'ColumnBatchCmd
        '
        Me.ColumnBatchCmd.HeaderText = "处理"
        Me.ColumnBatchCmd.Name = "ColumnBatchCmd"
        Me.ColumnBatchCmd.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnBatchCmd.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'ColumnDistance
        '
        Me.ColumnDistance.HeaderText = "里程"
        Me.ColumnDistance.Name = "ColumnDistance"
        '
        'ClassMyTabPageOffLine
        '
        Me.ClassMyTabPageOffLine.Controls.Add(Me.Panel8)
        Me.ClassMyTabPageOffLine.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageOffLine.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageOffLine.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageOffLine.Name = "ClassMyTabPageOffLine"
        Me.ClassMyTabPageOffLine.Size = New System.Drawing.Size(1123, 167)
        Me.ClassMyTabPageOffLine.TabIndex = 4
        Me.ClassMyTabPageOffLine.Text = "离线提示"
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.Transparent
        Me.Panel8.Controls.Add(Me.TableLayoutPanelOffLine)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel8.Size = New System.Drawing.Size(1123, 167)
        Me.Panel8.TabIndex = 8
        '
        'TableLayoutPanelOffLine
        '
        Me.TableLayoutPanelOffLine.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelOffLine.ColumnCount = 1
        Me.TableLayoutPanelOffLine.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelOffLine.Controls.Add(Me.DataGridViewOffline, 0, 1)
        Me.TableLayoutPanelOffLine.Controls.Add(Me.PanelDate, 0, 0)
        Me.TableLayoutPanelOffLine.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelOffLine.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanelOffLine.Name = "TableLayoutPanelOffLine"
        Me.TableLayoutPanelOffLine.RowCount = 2
        Me.TableLayoutPanelOffLine.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanelOffLine.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelOffLine.Size = New System.Drawing.Size(1121, 165)
        Me.TableLayoutPanelOffLine.TabIndex = 1
        '
        'DataGridViewOffline
        '
        Me.DataGridViewOffline.AllowUserToAddRows = False
        Me.DataGridViewOffline.AllowUserToDeleteRows = False
        Me.DataGridViewOffline.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle8.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewOffline.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridViewOffline.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewOffline.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnOfflineVno, Me.ColumnOfflineContent, Me.ColumnOfflineDate, Me.ColumnWhyOffline, Me.ColumnIsBatched, Me.ColumnCsn, Me.ColumnBatchDate, Me.ColumnBatchDetails, Me.ColumnOfflineBatch})
        Me.DataGridViewOffline.ContextMenuStrip = Me.ContextMenuStripCommon
        Me.DataGridViewOffline.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewOffline.EnableHeadersVisualStyles = False
        Me.DataGridViewOffline.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewOffline.Location = New System.Drawing.Point(3, 35)
        Me.DataGridViewOffline.Name = "DataGridViewOffline"
        Me.DataGridViewOffline.RowTemplate.Height = 23
        Me.DataGridViewOffline.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewOffline.Size = New System.Drawing.Size(1115, 127)
        Me.DataGridViewOffline.TabIndex = 0
        '
        'ColumnOfflineVno
        '
        Me.ColumnOfflineVno.HeaderText = "车牌号"
        Me.ColumnOfflineVno.Name = "ColumnOfflineVno"
        '
        'ColumnOfflineContent
        '
        Me.ColumnOfflineContent.HeaderText = "离线提示"
        Me.ColumnOfflineContent.Name = "ColumnOfflineContent"
        '
        'ColumnOfflineDate
        '
        Me.ColumnOfflineDate.HeaderText = "离线日期"
        Me.ColumnOfflineDate.Name = "ColumnOfflineDate"
        '
        'ColumnWhyOffline
        '
        Me.ColumnWhyOffline.HeaderText = "离线原因"
        Me.ColumnWhyOffline.Name = "ColumnWhyOffline"
        '
        'ColumnIsBatched
        '
        Me.ColumnIsBatched.FalseValue = "否"
        Me.ColumnIsBatched.HeaderText = "是否处理"
        Me.ColumnIsBatched.Name = "ColumnIsBatched"
        Me.ColumnIsBatched.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnIsBatched.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColumnIsBatched.TrueValue = "是"
        '
        'ColumnCsn
        '
        Me.ColumnCsn.HeaderText = "处理人"
        Me.ColumnCsn.Name = "ColumnCsn"
        '
        'ColumnBatchDate
        '
        Me.ColumnBatchDate.HeaderText = "处理日期"
        Me.ColumnBatchDate.Name = "ColumnBatchDate"
        '
        'ColumnBatchDetails
        '
        Me.ColumnBatchDetails.HeaderText = "处理细节"
        Me.ColumnBatchDetails.Name = "ColumnBatchDetails"
        '
        'ColumnOfflineBatch
        '
        Me.ColumnOfflineBatch.HeaderText = "处理"
        Me.ColumnOfflineBatch.Name = "ColumnOfflineBatch"
        '
        'PanelDate
        '
        Me.PanelDate.BackColor = System.Drawing.Color.Transparent
        Me.PanelDate.Controls.Add(Me.CheckBoxOfflineBatched)
        Me.PanelDate.Controls.Add(Me.CheckBoxOffLineInfo)
        Me.PanelDate.Controls.Add(Me.ButtonDownLoad)
        Me.PanelDate.Controls.Add(Me.UserControlDateTimePickerOffLine)
        Me.PanelDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDate.Location = New System.Drawing.Point(3, 3)
        Me.PanelDate.Name = "PanelDate"
        Me.PanelDate.Size = New System.Drawing.Size(1115, 26)
        Me.PanelDate.TabIndex = 1
        '
        'CheckBoxOfflineBatched
        '
        Me.CheckBoxOfflineBatched.AutoSize = True
        Me.CheckBoxOfflineBatched.Location = New System.Drawing.Point(626, 8)
        Me.CheckBoxOfflineBatched.Name = "CheckBoxOfflineBatched"
        Me.CheckBoxOfflineBatched.Size = New System.Drawing.Size(84, 16)
        Me.CheckBoxOfflineBatched.TabIndex = 3
        Me.CheckBoxOfflineBatched.Text = "已处理信息"
        '
        'CheckBoxOffLineInfo
        '
        Me.CheckBoxOffLineInfo.AutoSize = True
        Me.CheckBoxOffLineInfo.Location = New System.Drawing.Point(548, 8)
        Me.CheckBoxOffLineInfo.Name = "CheckBoxOffLineInfo"
        Me.CheckBoxOffLineInfo.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxOffLineInfo.TabIndex = 2
        Me.CheckBoxOffLineInfo.Text = "离线信息"
        '
        'ButtonDownLoad
        '
        Me.ButtonDownLoad.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDownLoad.BackColor = System.Drawing.Color.Transparent
        Me.ButtonDownLoad.BackgroundImage = CType(resources.GetObject("ButtonDownLoad.BackgroundImage"), System.Drawing.Image)
        Me.ButtonDownLoad.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonDownLoad.FlatAppearance.BorderSize = 0
        Me.ButtonDownLoad.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonDownLoad.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonDownLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDownLoad.ForeColor = System.Drawing.Color.Black
        Me.ButtonDownLoad.Location = New System.Drawing.Point(467, 1)
        Me.ButtonDownLoad.Name = "ButtonDownLoad"
        Me.ButtonDownLoad.Size = New System.Drawing.Size(68, 24)
        Me.ButtonDownLoad.TabIndex = 1
        Me.ButtonDownLoad.Text = "下载"
        Me.ButtonDownLoad.UseVisualStyleBackColor = False
        '
        'UserControlDateTimePickerOffLine
        '
        Me.UserControlDateTimePickerOffLine.EndTime = New Date(2017, 5, 5, 23, 59, 59, 0)
        Me.UserControlDateTimePickerOffLine.EndTimeString = "到2017年05月05日23时59分结束"
        Me.UserControlDateTimePickerOffLine.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDateTimePickerOffLine.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerOffLine.Name = "UserControlDateTimePickerOffLine"
        Me.UserControlDateTimePickerOffLine.ReportTotalString = "报表时间为：2017年05月05日，报表数据从2017年05月05日00时00分开始到2017年05月05日23时59分结束"
        Me.UserControlDateTimePickerOffLine.Size = New System.Drawing.Size(460, 32)
        Me.UserControlDateTimePickerOffLine.StartTime = New Date(2017, 5, 5, 0, 0, 1, 0)
        Me.UserControlDateTimePickerOffLine.StartTimeString = "从2017年05月05日00时00分开始"
        Me.UserControlDateTimePickerOffLine.TabIndex = 0
        '
        'ClassMyTabPageDriverWork
        '
        Me.ClassMyTabPageDriverWork.Controls.Add(Me.Panel9)
        Me.ClassMyTabPageDriverWork.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageDriverWork.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageDriverWork.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageDriverWork.Name = "ClassMyTabPageDriverWork"
        Me.ClassMyTabPageDriverWork.Size = New System.Drawing.Size(1123, 167)
        Me.ClassMyTabPageDriverWork.TabIndex = 3
        Me.ClassMyTabPageDriverWork.Text = "登退签"
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.Transparent
        Me.Panel9.Controls.Add(Me.SplitContainerDriverWork)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel9.Size = New System.Drawing.Size(1123, 167)
        Me.Panel9.TabIndex = 9
        '
        'SplitContainerDriverWork
        '
        Me.SplitContainerDriverWork.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainerDriverWork.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerDriverWork.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainerDriverWork.Location = New System.Drawing.Point(1, 1)
        Me.SplitContainerDriverWork.Margin = New System.Windows.Forms.Padding(0)
        Me.SplitContainerDriverWork.Name = "SplitContainerDriverWork"
        Me.SplitContainerDriverWork.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerDriverWork.Panel1
        '
        Me.SplitContainerDriverWork.Panel1.Controls.Add(Me.YGroupBox1)
        '
        'SplitContainerDriverWork.Panel2
        '
        Me.SplitContainerDriverWork.Panel2.Controls.Add(Me.DataGridViewDriverWorkLog)
        Me.SplitContainerDriverWork.Size = New System.Drawing.Size(1121, 165)
        Me.SplitContainerDriverWork.SplitterDistance = 35

    End Sub

End Class
