Partial Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGisClientNew))
        Dim DataGridViewCellStyle60 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle83 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle84 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle85 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        '
        'ClassMyTabPageSystemLog
        '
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
        DataGridViewCellStyle60.BackColor = System.Drawing.Color.AliceBlue
        Me.DataGridViewSystemLog.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle60
        Me.DataGridViewSystemLog.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle13.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewSystemLog.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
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
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle14.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewBaoYang.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle14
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
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle15.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewOffline.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle15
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
        Me.SplitContainerDriverWork.TabIndex = 1
        '
        'YGroupBox1
        '
        Me.YGroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox1.BackgroundImage = CType(resources.GetObject("YGroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.YGroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YGroupBox1.Controls.Add(Me.UserControlDateTimePickerDriverWork)
        Me.YGroupBox1.Controls.Add(Me.ButtonDownloadDriverWorkLog)
        Me.YGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox1.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.YGroupBox1.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.YGroupBox1.Name = "YGroupBox1"
        Me.YGroupBox1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.YGroupBox1.Size = New System.Drawing.Size(1121, 35)
        Me.YGroupBox1.TabIndex = 2
        Me.YGroupBox1.TabStop = False
        '
        'UserControlDateTimePickerDriverWork
        '
        Me.UserControlDateTimePickerDriverWork.EndTime = New Date(2017, 5, 5, 23, 59, 59, 0)
        Me.UserControlDateTimePickerDriverWork.EndTimeString = "到2017年05月05日23时59分结束"
        Me.UserControlDateTimePickerDriverWork.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDateTimePickerDriverWork.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerDriverWork.Name = "UserControlDateTimePickerDriverWork"
        Me.UserControlDateTimePickerDriverWork.ReportTotalString = "报表时间为：2017年05月05日，报表数据从2017年05月05日00时00分开始到2017年05月05日23时59分结束"
        Me.UserControlDateTimePickerDriverWork.Size = New System.Drawing.Size(459, 32)
        Me.UserControlDateTimePickerDriverWork.StartTime = New Date(2017, 5, 5, 0, 0, 1, 0)
        Me.UserControlDateTimePickerDriverWork.StartTimeString = "从2017年05月05日00时00分开始"
        Me.UserControlDateTimePickerDriverWork.TabIndex = 0
        '
        'ButtonDownloadDriverWorkLog
        '
        Me.ButtonDownloadDriverWorkLog.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDownloadDriverWorkLog.BackColor = System.Drawing.Color.Transparent
        Me.ButtonDownloadDriverWorkLog.BackgroundImage = CType(resources.GetObject("ButtonDownloadDriverWorkLog.BackgroundImage"), System.Drawing.Image)
        Me.ButtonDownloadDriverWorkLog.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonDownloadDriverWorkLog.FlatAppearance.BorderSize = 0
        Me.ButtonDownloadDriverWorkLog.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonDownloadDriverWorkLog.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonDownloadDriverWorkLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDownloadDriverWorkLog.ForeColor = System.Drawing.Color.Black
        Me.ButtonDownloadDriverWorkLog.Location = New System.Drawing.Point(464, 2)
        Me.ButtonDownloadDriverWorkLog.Name = "ButtonDownloadDriverWorkLog"
        Me.ButtonDownloadDriverWorkLog.Size = New System.Drawing.Size(68, 24)
        Me.ButtonDownloadDriverWorkLog.TabIndex = 1
        Me.ButtonDownloadDriverWorkLog.Text = "下载"
        Me.ButtonDownloadDriverWorkLog.UseVisualStyleBackColor = False
        '
        'DataGridViewDriverWorkLog
        '
        Me.DataGridViewDriverWorkLog.AllowUserToAddRows = False
        Me.DataGridViewDriverWorkLog.AllowUserToDeleteRows = False
        Me.DataGridViewDriverWorkLog.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle83.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle83.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle83.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle83.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle83.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle83.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle83.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewDriverWorkLog.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle83
        Me.DataGridViewDriverWorkLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewDriverWorkLog.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnDWLVehicleNo, Me.ColumnDWLDriver, Me.ColumnDWLDate, Me.ColumnDWLLogState})
        Me.DataGridViewDriverWorkLog.ContextMenuStrip = Me.ContextMenuStripCommon
        Me.DataGridViewDriverWorkLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewDriverWorkLog.EnableHeadersVisualStyles = False
        Me.DataGridViewDriverWorkLog.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewDriverWorkLog.Location = New System.Drawing.Point(0, 0)
        Me.DataGridViewDriverWorkLog.Name = "DataGridViewDriverWorkLog"
        Me.DataGridViewDriverWorkLog.RowTemplate.Height = 23
        Me.DataGridViewDriverWorkLog.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewDriverWorkLog.Size = New System.Drawing.Size(1121, 126)
        Me.DataGridViewDriverWorkLog.TabIndex = 0
        '
        'ColumnDWLVehicleNo
        '
        Me.ColumnDWLVehicleNo.HeaderText = "车牌号"
        Me.ColumnDWLVehicleNo.Name = "ColumnDWLVehicleNo"
        '
        'ColumnDWLDriver
        '
        Me.ColumnDWLDriver.HeaderText = "司机"
        Me.ColumnDWLDriver.Name = "ColumnDWLDriver"
        '
        'ColumnDWLDate
        '
        Me.ColumnDWLDate.HeaderText = "日期"
        Me.ColumnDWLDate.Name = "ColumnDWLDate"
        '
        'ColumnDWLLogState
        '
        Me.ColumnDWLLogState.HeaderText = "登退签"
        Me.ColumnDWLLogState.Name = "ColumnDWLLogState"
        '
        'ClassMyTabPageOfflineReport
        '
        Me.ClassMyTabPageOfflineReport.Controls.Add(Me.Panel10)
        Me.ClassMyTabPageOfflineReport.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageOfflineReport.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageOfflineReport.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageOfflineReport.Name = "ClassMyTabPageOfflineReport"
        Me.ClassMyTabPageOfflineReport.Size = New System.Drawing.Size(1123, 167)
        Me.ClassMyTabPageOfflineReport.TabIndex = 2
        Me.ClassMyTabPageOfflineReport.Text = "离线统计"
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.Transparent
        Me.Panel10.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10.Location = New System.Drawing.Point(0, 0)
        Me.Panel10.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel10.Size = New System.Drawing.Size(1123, 167)
        Me.Panel10.TabIndex = 10
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 472.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.YGroupBox2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DataGridViewOfflineReport, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1121, 165)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'YGroupBox2
        '
        Me.YGroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox2.BackgroundImage = CType(resources.GetObject("YGroupBox2.BackgroundImage"), System.Drawing.Image)
        Me.YGroupBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.TableLayoutPanel1.SetColumnSpan(Me.YGroupBox2, 2)
        Me.YGroupBox2.Controls.Add(Me.UserControlDateTimePickerOfflineReport)
        Me.YGroupBox2.Controls.Add(Me.ButtonOfflineReport)
        Me.YGroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox2.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox2.Location = New System.Drawing.Point(0, 2)
        Me.YGroupBox2.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.YGroupBox2.Name = "YGroupBox2"
        Me.YGroupBox2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.YGroupBox2.Size = New System.Drawing.Size(1121, 30)
        Me.YGroupBox2.TabIndex = 3
        Me.YGroupBox2.TabStop = False
        Me.YGroupBox2.Text = "YGroupBox2"
        '
        'UserControlDateTimePickerOfflineReport
        '
        Me.UserControlDateTimePickerOfflineReport.EndTime = New Date(2017, 5, 5, 23, 59, 59, 0)
        Me.UserControlDateTimePickerOfflineReport.EndTimeString = "到2017年05月05日23时59分结束"
        Me.UserControlDateTimePickerOfflineReport.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDateTimePickerOfflineReport.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerOfflineReport.Name = "UserControlDateTimePickerOfflineReport"
        Me.UserControlDateTimePickerOfflineReport.ReportTotalString = "报表时间为：2017年05月05日，报表数据从2017年05月05日00时00分开始到2017年05月05日23时59分结束"
        Me.UserControlDateTimePickerOfflineReport.Size = New System.Drawing.Size(470, 30)
        Me.UserControlDateTimePickerOfflineReport.StartTime = New Date(2017, 5, 5, 0, 0, 1, 0)
        Me.UserControlDateTimePickerOfflineReport.StartTimeString = "从2017年05月05日00时00分开始"
        Me.UserControlDateTimePickerOfflineReport.TabIndex = 0
        '
        'ButtonOfflineReport
        '
        Me.ButtonOfflineReport.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOfflineReport.BackColor = System.Drawing.Color.Transparent
        Me.ButtonOfflineReport.BackgroundImage = CType(resources.GetObject("ButtonOfflineReport.BackgroundImage"), System.Drawing.Image)
        Me.ButtonOfflineReport.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonOfflineReport.FlatAppearance.BorderSize = 0
        Me.ButtonOfflineReport.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonOfflineReport.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonOfflineReport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOfflineReport.ForeColor = System.Drawing.Color.Black
        Me.ButtonOfflineReport.Location = New System.Drawing.Point(475, 2)
        Me.ButtonOfflineReport.Name = "ButtonOfflineReport"
        Me.ButtonOfflineReport.Size = New System.Drawing.Size(68, 24)
        Me.ButtonOfflineReport.TabIndex = 1
        Me.ButtonOfflineReport.Text = "统计"
        Me.ButtonOfflineReport.UseVisualStyleBackColor = False
        '
        'DataGridViewOfflineReport
        '
        Me.DataGridViewOfflineReport.AllowUserToAddRows = False
        Me.DataGridViewOfflineReport.AllowUserToDeleteRows = False
        DataGridViewCellStyle84.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGridViewOfflineReport.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle84
        Me.DataGridViewOfflineReport.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle85.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle85.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle85.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle85.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle85.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle85.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle85.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewOfflineReport.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle85
        Me.DataGridViewOfflineReport.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TableLayoutPanel1.SetColumnSpan(Me.DataGridViewOfflineReport, 2)
        Me.DataGridViewOfflineReport.ContextMenuStrip = Me.ContextMenuStripCommon
        Me.DataGridViewOfflineReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewOfflineReport.EnableHeadersVisualStyles = False
        Me.DataGridViewOfflineReport.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewOfflineReport.Location = New System.Drawing.Point(3, 35)
        Me.DataGridViewOfflineReport.MultiSelect = False
        Me.DataGridViewOfflineReport.Name = "DataGridViewOfflineReport"
        Me.DataGridViewOfflineReport.ReadOnly = True
        Me.DataGridViewOfflineReport.RowTemplate.Height = 23
        Me.DataGridViewOfflineReport.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewOfflineReport.Size = New System.Drawing.Size(1115, 127)
        Me.DataGridViewOfflineReport.TabIndex = 2
        Me.DataGridViewOfflineReport.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnOfflineReportVno, Me.ColumnOfflineReportContent, Me.ColumnOfflineReportDate})
        '
        'ColumnOfflineReportVno
        '
        Me.ColumnOfflineReportVno.HeaderText = "车牌号"
        Me.ColumnOfflineReportVno.Name = "ColumnOfflineReportVno"
        '
        'ColumnOfflineReportContent
        '
        Me.ColumnOfflineReportContent.HeaderText = "状态"
        Me.ColumnOfflineReportContent.Name = "ColumnOfflineReportContent"
        '
        'ColumnOfflineReportDate
        '
        Me.ColumnOfflineReportDate.HeaderText = "离线日期"
        Me.ColumnOfflineReportDate.Name = "ColumnOfflineReportDate"
        '
        'ClassMyTabPageManualPos
        '
        Me.ClassMyTabPageManualPos.Controls.Add(Me.Panel11)
        Me.ClassMyTabPageManualPos.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageManualPos.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageManualPos.Margin = New System.Windows.Forms.Padding(2)
        Me.ClassMyTabPageManualPos.Name = "ClassMyTabPageManualPos"
        Me.ClassMyTabPageManualPos.Size = New System.Drawing.Size(1123, 167)
        Me.ClassMyTabPageManualPos.TabIndex = 1
        Me.ClassMyTabPageManualPos.Text = "手动定位"
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.Color.Transparent
        Me.Panel11.Controls.Add(Me.YGroupBox3)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel11.Location = New System.Drawing.Point(0, 0)
        Me.Panel11.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel11.Size = New System.Drawing.Size(1123, 167)
        Me.Panel11.TabIndex = 11
        '
        'YGroupBox3
        '
        Me.YGroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox3.BackgroundImage = CType(resources.GetObject("YGroupBox3.BackgroundImage"), System.Drawing.Image)
        Me.YGroupBox3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YGroupBox3.Controls.Add(Me.LabelLng)
        Me.YGroupBox3.Controls.Add(Me.ButtonManualSearch)
        Me.YGroupBox3.Controls.Add(Me.LabelLat)
        Me.YGroupBox3.Controls.Add(Me.LabelRetAddr)
        Me.YGroupBox3.Controls.Add(Me.TextBoxLat)
        Me.YGroupBox3.Controls.Add(Me.TextBoxLng)
        Me.YGroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox3.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox3.Location = New System.Drawing.Point(1, 1)
        Me.YGroupBox3.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.YGroupBox3.Name = "YGroupBox3"
        Me.YGroupBox3.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.YGroupBox3.Size = New System.Drawing.Size(1121, 165)
        Me.YGroupBox3.TabIndex = 7
        Me.YGroupBox3.TabStop = False
        '
        'LabelLng
        '
        Me.LabelLng.AutoSize = True
        Me.LabelLng.BackColor = System.Drawing.Color.Transparent
        Me.LabelLng.Location = New System.Drawing.Point(43, 14)
        Me.LabelLng.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelLng.Name = "LabelLng"
        Me.LabelLng.Size = New System.Drawing.Size(29, 12)
        Me.LabelLng.TabIndex = 0
        Me.LabelLng.Text = "经度"
        '
        'ButtonManualSearch
        '
        Me.ButtonManualSearch.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonManualSearch.BackColor = System.Drawing.Color.Transparent
        Me.ButtonManualSearch.BackgroundImage = CType(resources.GetObject("ButtonManualSearch.BackgroundImage"), System.Drawing.Image)
        Me.ButtonManualSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonManualSearch.FlatAppearance.BorderSize = 0
        Me.ButtonManualSearch.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonManualSearch.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
    End Sub

End Class
