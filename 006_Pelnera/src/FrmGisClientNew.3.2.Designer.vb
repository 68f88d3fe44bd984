Imports System.Drawing.Drawing2D
Imports System.Timers
Imports NetLibrary
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting


Partial Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    '设计器所必需的
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGisClientNew))
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.UserControlDateTimePickerDriverWork.ReportTotalString = "报表时间为：2017年05月05日，报表数据从2017年05月05日00时00分开始到2017年05月05日23时5" &
    "9分结束"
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
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewDriverWorkLog.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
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
        Me.UserControlDateTimePickerOfflineReport.ReportTotalString = "报表时间为：2017年05月05日，报表数据从2017年05月05日00时00分开始到2017年05月05日23时5" &
    "9分结束"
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
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGridViewOfflineReport.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridViewOfflineReport.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle9.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewOfflineReport.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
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
        Me.ButtonManualSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonManualSearch.ForeColor = System.Drawing.Color.Black
        Me.ButtonManualSearch.Location = New System.Drawing.Point(282, 10)
        Me.ButtonManualSearch.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonManualSearch.Name = "ButtonManualSearch"
        Me.ButtonManualSearch.Size = New System.Drawing.Size(68, 24)
        Me.ButtonManualSearch.TabIndex = 6
        Me.ButtonManualSearch.Text = "定位"
        Me.ButtonManualSearch.UseVisualStyleBackColor = False
        '
        'LabelLat
        '
        Me.LabelLat.AutoSize = True
        Me.LabelLat.BackColor = System.Drawing.Color.Transparent
        Me.LabelLat.Location = New System.Drawing.Point(155, 14)
        Me.LabelLat.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelLat.Name = "LabelLat"
        Me.LabelLat.Size = New System.Drawing.Size(29, 12)
        Me.LabelLat.TabIndex = 2
        Me.LabelLat.Text = "纬度"
        '
        'LabelRetAddr
        '
        Me.LabelRetAddr.BackColor = System.Drawing.Color.Transparent
        Me.LabelRetAddr.Location = New System.Drawing.Point(45, 45)
        Me.LabelRetAddr.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelRetAddr.Name = "LabelRetAddr"
        Me.LabelRetAddr.Size = New System.Drawing.Size(295, 77)
        Me.LabelRetAddr.TabIndex = 5
        Me.LabelRetAddr.Text = "Label1"
        '
        'TextBoxLat
        '
        Me.TextBoxLat.Location = New System.Drawing.Point(188, 12)
        Me.TextBoxLat.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLat.Name = "TextBoxLat"
        Me.TextBoxLat.Size = New System.Drawing.Size(91, 21)
        Me.TextBoxLat.TabIndex = 3
        '
        'TextBoxLng
        '
        Me.TextBoxLng.Location = New System.Drawing.Point(75, 12)
        Me.TextBoxLng.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLng.Name = "TextBoxLng"
        Me.TextBoxLng.Size = New System.Drawing.Size(76, 21)
        Me.TextBoxLng.TabIndex = 1
        '
        'SplitContainer4
        '
        Me.SplitContainer4.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer4.IsSplitterFixed = True
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer4.Size = New System.Drawing.Size(1494, 395)
        Me.SplitContainer4.SplitterDistance = 369
        Me.SplitContainer4.SplitterWidth = 1
        Me.SplitContainer4.TabIndex = 4
        '
        'ColRecNow
        '
        Me.ColRecNow.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.ColRecNow.HeaderText = "实时"
        Me.ColRecNow.Name = "ColRecNow"
        Me.ColRecNow.ReadOnly = True
        Me.ColRecNow.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColRecNow.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColRecNow.ToolTipText = "是否实时接收数据？"
        Me.ColRecNow.TrueValue = "1"
        Me.ColRecNow.Width = 54
        '
        'ColGroupName
        '
        Me.ColGroupName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColGroupName.HeaderText = "组名"
        Me.ColGroupName.Name = "ColGroupName"
        Me.ColGroupName.ReadOnly = True
        Me.ColGroupName.ToolTipText = "显示分组名称"
        Me.ColGroupName.Width = 62
        '
        'colVehicleName
        '
        Me.colVehicleName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colVehicleName.HeaderText = "车牌号"
        Me.colVehicleName.Name = "colVehicleName"
        Me.colVehicleName.ReadOnly = True
        Me.colVehicleName.Width = 77
        '
        'colVehicleSpeed
        '
        Me.colVehicleSpeed.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colVehicleSpeed.HeaderText = "车速"
        Me.colVehicleSpeed.Name = "colVehicleSpeed"
        Me.colVehicleSpeed.ReadOnly = True
        Me.colVehicleSpeed.Width = 62
        '
        'colAngle
        '
        Me.colAngle.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colAngle.HeaderText = "方向"
        Me.colAngle.Name = "colAngle"
        Me.colAngle.ReadOnly = True
        Me.colAngle.Width = 62
        '
        'ColAreaName
        '
        Me.ColAreaName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColAreaName.HeaderText = "所在地"
        Me.ColAreaName.Name = "ColAreaName"
        Me.ColAreaName.ReadOnly = True
        Me.ColAreaName.Width = 129
        '
        'colInterval
        '
        Me.colInterval.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colInterval.HeaderText = "间隔"
        Me.colInterval.Name = "colInterval"
        Me.colInterval.ReadOnly = True
        Me.colInterval.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colInterval.Width = 62
        '
        'colDate
        '
        Me.colDate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colDate.HeaderText = "GPS时间"
        Me.colDate.Name = "colDate"
        Me.colDate.ReadOnly = True
        Me.colDate.Width = 160
        '
        'colIsValide
        '
        Me.colIsValide.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colIsValide.HeaderText = "有效"
        Me.colIsValide.Name = "colIsValide"
        Me.colIsValide.ReadOnly = True
        Me.colIsValide.Width = 70
        '
        'colIsOnline
        '
        Me.colIsOnline.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colIsOnline.HeaderText = "在线"
        Me.colIsOnline.Name = "colIsOnline"
        Me.colIsOnline.ReadOnly = True
        Me.colIsOnline.Width = 66
        '
        'ColumnIsLoadOn
        '
        Me.ColumnIsLoadOn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnIsLoadOn.HeaderText = "载客"
        Me.ColumnIsLoadOn.Name = "ColumnIsLoadOn"
        Me.ColumnIsLoadOn.ReadOnly = True
        Me.ColumnIsLoadOn.Width = 66
        '
        'ColumnIsPowerOn
        '
        Me.ColumnIsPowerOn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnIsPowerOn.HeaderText = "点火"
        Me.ColumnIsPowerOn.Name = "ColumnIsPowerOn"
        Me.ColumnIsPowerOn.ReadOnly = True
        Me.ColumnIsPowerOn.Width = 66
        '
        'ColumnWeight
        '
        Me.ColumnWeight.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnWeight.HeaderText = "载重(KG)"
        Me.ColumnWeight.Name = "ColumnWeight"
        Me.ColumnWeight.ReadOnly = True
        '
        'ColumnOther
        '
        Me.ColumnOther.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnOther.HeaderText = "扩展信息"
        Me.ColumnOther.Name = "ColumnOther"
        Me.ColumnOther.ReadOnly = True
        Me.ColumnOther.Width = 92
        '
        'colLongtitude
        '
        Me.colLongtitude.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colLongtitude.HeaderText = "经度"
        Me.colLongtitude.Name = "colLongtitude"
        Me.colLongtitude.ReadOnly = True
        Me.colLongtitude.Width = 80
        '
        'colLatitude
        '
        Me.colLatitude.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colLatitude.HeaderText = "纬度"
        Me.colLatitude.Name = "colLatitude"
        Me.colLatitude.ReadOnly = True
        Me.colLatitude.Width = 80
        '
        'ColumnTerminalID
        '
        Me.ColumnTerminalID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnTerminalID.HeaderText = "终端号"
        Me.ColumnTerminalID.Name = "ColumnTerminalID"
        Me.ColumnTerminalID.ReadOnly = True
        Me.ColumnTerminalID.Width = 77
        '
        'ColumnMemo
        '
        Me.ColumnMemo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.ColumnMemo.HeaderText = "距到期"
        Me.ColumnMemo.Name = "ColumnMemo"
        Me.ColumnMemo.ReadOnly = True
        Me.ColumnMemo.Width = 66
        '
        'FrmGisClientNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1125, 573)
        Me.Controls.Add(Me.PanelEx1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = My.Resources.Resources.gpsico
        Me.KeyPreview = True
        Me.Name = "FrmGisClientNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.TabText = "实时监控"
        Me.Text = "实时监控"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ContextMenuStripMain.ResumeLayout(False)
        Me.ContextMenuStripPosition.ResumeLayout(False)
        CType(Me.DataGridViewFocusOne, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripCommon.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.PanelEx1.ResumeLayout(False)
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.TableLayoutPanelMain.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ToolStripGisMonitor.ResumeLayout(False)
        Me.ToolStripGisMonitor.PerformLayout()
        Me.TabControlBottom.ResumeLayout(False)
        Me.ClassMyTabPageMonitor.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanelMonitor.ResumeLayout(False)
        Me.GroupBoxMonitor.ResumeLayout(False)
        Me.GroupBoxMonitor.PerformLayout()
        CType(Me.DataGridViewDisp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageRecMsg.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.TableLayoutPanelMessage.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.DataGridViewMsgList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageAlert.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.TableLayoutPanelAlert.ResumeLayout(False)
        CType(Me.DataGridViewAlertMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ClassMyTabPageCmdLogList.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.TableLayoutPanelCmdLog.ResumeLayout(False)
        CType(Me.DataGridViewCmdLogList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ClassMyTabPageSystemLog.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        CType(Me.DataGridViewSystemLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageFocusOne.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.ClassMyTabPageBaoYang.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        CType(Me.DataGridViewBaoYang, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageOffLine.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.TableLayoutPanelOffLine.ResumeLayout(False)
        CType(Me.DataGridViewOffline, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelDate.ResumeLayout(False)
        Me.PanelDate.PerformLayout()
        Me.ClassMyTabPageDriverWork.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.SplitContainerDriverWork.Panel1.ResumeLayout(False)
        Me.SplitContainerDriverWork.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerDriverWork, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerDriverWork.ResumeLayout(False)
        Me.YGroupBox1.ResumeLayout(False)
        CType(Me.DataGridViewDriverWorkLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageOfflineReport.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.YGroupBox2.ResumeLayout(False)
        CType(Me.DataGridViewOfflineReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageManualPos.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.YGroupBox3.ResumeLayout(False)
        Me.YGroupBox3.PerformLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
