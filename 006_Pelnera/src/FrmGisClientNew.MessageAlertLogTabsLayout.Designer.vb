Partial Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGisClientNew))
		Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle40 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle43 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle44 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle45 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.GroupBoxMonitor.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
		Me.GroupBoxMonitor.Name = "GroupBoxMonitor"
		Me.GroupBoxMonitor.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
		Me.GroupBoxMonitor.Size = New System.Drawing.Size(1121, 25)
		Me.GroupBoxMonitor.TabIndex = 2
		Me.GroupBoxMonitor.TabStop = False
		'
		'CheckBoxShowPopupPhoto
		'
		Me.CheckBoxShowPopupPhoto.AutoSize = True
		Me.CheckBoxShowPopupPhoto.Location = New System.Drawing.Point(668, 4)
		Me.CheckBoxShowPopupPhoto.Margin = New System.Windows.Forms.Padding(2)
		Me.CheckBoxShowPopupPhoto.Name = "CheckBoxShowPopupPhoto"
		Me.CheckBoxShowPopupPhoto.Size = New System.Drawing.Size(72, 16)
		Me.CheckBoxShowPopupPhoto.TabIndex = 15
		Me.CheckBoxShowPopupPhoto.Text = "弹出照片"
		Me.CheckBoxShowPopupPhoto.UseVisualStyleBackColor = True
		'
		'ComboBoxSearchVehicle
		'
		Me.ComboBoxSearchVehicle.FormattingEnabled = True
		Me.ComboBoxSearchVehicle.ItemHeight = 12
		Me.ComboBoxSearchVehicle.Location = New System.Drawing.Point(328, 3)
		Me.ComboBoxSearchVehicle.Name = "ComboBoxSearchVehicle"
		Me.ComboBoxSearchVehicle.Size = New System.Drawing.Size(121, 20)
		Me.ComboBoxSearchVehicle.TabIndex = 14
		'
		'LabelVehicleGroup
		'
		Me.LabelVehicleGroup.AutoSize = True
		Me.LabelVehicleGroup.BackColor = System.Drawing.Color.Transparent
		Me.LabelVehicleGroup.Location = New System.Drawing.Point(3, 5)
		Me.LabelVehicleGroup.Name = "LabelVehicleGroup"
		Me.LabelVehicleGroup.Size = New System.Drawing.Size(41, 12)
		Me.LabelVehicleGroup.TabIndex = 3
		Me.LabelVehicleGroup.Text = "分组："
		'
		'LabelViewSelect
		'
		Me.LabelViewSelect.AutoSize = True
		Me.LabelViewSelect.BackColor = System.Drawing.Color.Transparent
		Me.LabelViewSelect.Location = New System.Drawing.Point(496, 7)
		Me.LabelViewSelect.Name = "LabelViewSelect"
		Me.LabelViewSelect.Size = New System.Drawing.Size(65, 12)
		Me.LabelViewSelect.TabIndex = 13
		Me.LabelViewSelect.Text = "视图选择："
		'
		'CheckBoxCheckAll
		'
		Me.CheckBoxCheckAll.AutoSize = True
		Me.CheckBoxCheckAll.Location = New System.Drawing.Point(454, 6)
		Me.CheckBoxCheckAll.Name = "CheckBoxCheckAll"
		Me.CheckBoxCheckAll.Size = New System.Drawing.Size(48, 16)
		Me.CheckBoxCheckAll.TabIndex = 12
		Me.CheckBoxCheckAll.Text = "全选"
		'
		'LabelVehicle
		'
		Me.LabelVehicle.AutoSize = True
		Me.LabelVehicle.BackColor = System.Drawing.Color.Transparent
		Me.LabelVehicle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.LabelVehicle.Location = New System.Drawing.Point(156, 4)
		Me.LabelVehicle.Name = "LabelVehicle"
		Me.LabelVehicle.Size = New System.Drawing.Size(55, 14)
		Me.LabelVehicle.TabIndex = 4
		Me.LabelVehicle.Text = "终端号："
		'
		'DataGridViewDisp
		'
		Me.DataGridViewDisp.AllowUserToAddRows = False
		Me.DataGridViewDisp.AllowUserToDeleteRows = False
		DataGridViewCellStyle37.BackColor = System.Drawing.Color.AliceBlue
		Me.DataGridViewDisp.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle37
		Me.DataGridViewDisp.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		Me.DataGridViewDisp.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
		DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle38.BackColor = System.Drawing.Color.Transparent
		DataGridViewCellStyle38.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
		DataGridViewCellStyle38.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle38.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle38.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle38.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGridViewDisp.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle38
		Me.DataGridViewDisp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.DataGridViewDisp.ContextMenuStrip = Me.ContextMenuStripPosition
		DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle39.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle39.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
		DataGridViewCellStyle39.ForeColor = System.Drawing.Color.Black
		DataGridViewCellStyle39.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle39.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle39.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.DataGridViewDisp.DefaultCellStyle = DataGridViewCellStyle39
		Me.DataGridViewDisp.Dock = System.Windows.Forms.DockStyle.Fill
		Me.DataGridViewDisp.EnableHeadersVisualStyles = False
		Me.DataGridViewDisp.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
		Me.DataGridViewDisp.Location = New System.Drawing.Point(2, 29)
		Me.DataGridViewDisp.Margin = New System.Windows.Forms.Padding(2)
		Me.DataGridViewDisp.MultiSelect = False
		Me.DataGridViewDisp.Name = "DataGridViewDisp"
		Me.DataGridViewDisp.ReadOnly = True
		Me.DataGridViewDisp.RowTemplate.Height = 27
		Me.DataGridViewDisp.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.DataGridViewDisp.Size = New System.Drawing.Size(1117, 134)
		Me.DataGridViewDisp.TabIndex = 3
		'
		'ClassMyTabPageRecMsg
		'
		Me.ClassMyTabPageRecMsg.Controls.Add(Me.Panel2)
		Me.ClassMyTabPageRecMsg.ForeColor = System.Drawing.Color.Black
		Me.ClassMyTabPageRecMsg.Location = New System.Drawing.Point(1, 19)
		Me.ClassMyTabPageRecMsg.Margin = New System.Windows.Forms.Padding(2)
		Me.ClassMyTabPageRecMsg.Name = "ClassMyTabPageRecMsg"
		Me.ClassMyTabPageRecMsg.Size = New System.Drawing.Size(1123, 167)
		Me.ClassMyTabPageRecMsg.TabIndex = 10
		Me.ClassMyTabPageRecMsg.Text = "收到信息"
		'
		'Panel2
		'
		Me.Panel2.BackColor = System.Drawing.Color.Transparent
		Me.Panel2.Controls.Add(Me.TableLayoutPanelMessage)
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel2.Location = New System.Drawing.Point(0, 0)
		Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Padding = New System.Windows.Forms.Padding(1)
		Me.Panel2.Size = New System.Drawing.Size(1123, 167)
		Me.Panel2.TabIndex = 2
		'
		'TableLayoutPanelMessage
		'
		Me.TableLayoutPanelMessage.BackColor = System.Drawing.Color.Transparent
		Me.TableLayoutPanelMessage.ColumnCount = 1
		Me.TableLayoutPanelMessage.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanelMessage.Controls.Add(Me.GroupBox2, 0, 0)
		Me.TableLayoutPanelMessage.Controls.Add(Me.DataGridViewMsgList, 0, 1)
		Me.TableLayoutPanelMessage.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanelMessage.Location = New System.Drawing.Point(1, 1)
		Me.TableLayoutPanelMessage.Margin = New System.Windows.Forms.Padding(2)
		Me.TableLayoutPanelMessage.Name = "TableLayoutPanelMessage"
		Me.TableLayoutPanelMessage.RowCount = 2
		Me.TableLayoutPanelMessage.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
		Me.TableLayoutPanelMessage.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanelMessage.Size = New System.Drawing.Size(1121, 165)
		Me.TableLayoutPanelMessage.TabIndex = 2
		'
		'GroupBox2
		'
		Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
		Me.GroupBox2.BackgroundImage = CType(resources.GetObject("GroupBox2.BackgroundImage"), System.Drawing.Image)
		Me.GroupBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		Me.GroupBox2.Controls.Add(Me.ButtonMsgDownload)
		Me.GroupBox2.Controls.Add(Me.UserControlDateTimePickerMsg)
		Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.GroupBox2.ForeColor = System.Drawing.Color.Black
		Me.GroupBox2.Location = New System.Drawing.Point(2, 2)
		Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
		Me.GroupBox2.Size = New System.Drawing.Size(1117, 28)
		Me.GroupBox2.TabIndex = 3
		Me.GroupBox2.TabStop = False
		'
		'ButtonMsgDownload
		'
		Me.ButtonMsgDownload.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.ButtonMsgDownload.BackColor = System.Drawing.Color.Transparent
		Me.ButtonMsgDownload.BackgroundImage = CType(resources.GetObject("ButtonMsgDownload.BackgroundImage"), System.Drawing.Image)
		Me.ButtonMsgDownload.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		Me.ButtonMsgDownload.FlatAppearance.BorderSize = 0
		Me.ButtonMsgDownload.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
		Me.ButtonMsgDownload.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
		Me.ButtonMsgDownload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.ButtonMsgDownload.ForeColor = System.Drawing.Color.Black
		Me.ButtonMsgDownload.Location = New System.Drawing.Point(464, 2)
		Me.ButtonMsgDownload.Name = "ButtonMsgDownload"
		Me.ButtonMsgDownload.Size = New System.Drawing.Size(68, 24)
		Me.ButtonMsgDownload.TabIndex = 4
		Me.ButtonMsgDownload.Text = "下载"
		Me.ButtonMsgDownload.UseVisualStyleBackColor = False
		'
		'UserControlDateTimePickerMsg
		'
		Me.UserControlDateTimePickerMsg.EndTime = New Date(2017, 5, 5, 23, 59, 59, 0)
		Me.UserControlDateTimePickerMsg.EndTimeString = "到2017年05月05日23时59分结束"
		Me.UserControlDateTimePickerMsg.Location = New System.Drawing.Point(1, 1)
		Me.UserControlDateTimePickerMsg.Margin = New System.Windows.Forms.Padding(1)
		Me.UserControlDateTimePickerMsg.Name = "UserControlDateTimePickerMsg"
		Me.UserControlDateTimePickerMsg.ReportTotalString = "报表时间为：2017年05月05日，报表数据从2017年05月05日00时00分开始到2017年05月05日23时" & _ 
					"59分结束"
		Me.UserControlDateTimePickerMsg.Size = New System.Drawing.Size(460, 32)
		Me.UserControlDateTimePickerMsg.StartTime = New Date(2017, 5, 5, 0, 0, 1, 0)
		Me.UserControlDateTimePickerMsg.StartTimeString = "从2017年05月05日00时00分开始"
		Me.UserControlDateTimePickerMsg.TabIndex = 5
		'
		'DataGridViewMsgList
		'
		Me.DataGridViewMsgList.AllowUserToAddRows = False
		Me.DataGridViewMsgList.AllowUserToDeleteRows = False
		DataGridViewCellStyle40.BackColor = System.Drawing.Color.AliceBlue
		Me.DataGridViewMsgList.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle40
		Me.DataGridViewMsgList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		DataGridViewCellStyle41.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle41.BackColor = System.Drawing.Color.Transparent
		DataGridViewCellStyle41.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
		DataGridViewCellStyle41.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle41.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle41.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle41.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGridViewMsgList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle41
		Me.DataGridViewMsgList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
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
		DataGridViewCellStyle42.BackColor = System.Drawing.Color.AliceBlue
		Me.DataGridViewAlertMsg.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle42
		Me.DataGridViewAlertMsg.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		DataGridViewCellStyle43.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle43.BackColor = System.Drawing.Color.Transparent
		DataGridViewCellStyle43.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
		DataGridViewCellStyle43.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle43.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle43.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle43.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGridViewAlertMsg.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle43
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
		Me.UserControlDateTimePickerAlertMsg.ReportTotalString = "报表时间为：2017年05月05日，报表数据从2017年05月05日00时00分开始到2017年05月05日23时" & _ 
					"59分结束"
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
		DataGridViewCellStyle44.BackColor = System.Drawing.Color.AliceBlue
		Me.DataGridViewCmdLogList.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle44
		Me.DataGridViewCmdLogList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		DataGridViewCellStyle45.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle45.BackColor = System.Drawing.Color.Transparent
		DataGridViewCellStyle45.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
		DataGridViewCellStyle45.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle45.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle45.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle45.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGridViewCmdLogList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle45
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
		Me.UserControlDateTimePickerCmdOpr.ReportTotalString = "报表时间为：2017年05月05日，报表数据从2017年05月05日00时00分开始到2017年05月05日23时" & _ 
					"59分结束"
		Me.UserControlDateTimePickerCmdOpr.Size = New System.Drawing.Size(464, 32)
		Me.UserControlDateTimePickerCmdOpr.StartTime = New Date(2017, 5, 5, 0, 0, 1, 0)
		Me.UserControlDateTimePickerCmdOpr.StartTimeString = "从2017年05月05日00时00分开始"
		Me.UserControlDateTimePickerCmdOpr.TabIndex = 5
		'
		'ClassMyTabPageSystemLog
		'
		Me.ClassMyTabPageSystemLog.Controls.Add(Me.Panel5)
	End Sub
End Class
