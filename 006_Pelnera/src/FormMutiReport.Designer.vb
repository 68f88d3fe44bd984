<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMutiReport
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMutiReport))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.ButtonPowerOff = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonLoadOn = New WindowsControlLibrary.MyControls.YNButton()
        Me.UserControlDateTimePickerExtendReport = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.ButtonDownLoad = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonAccOn = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonOilAdd = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonStop = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonOilSub = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonRunSpd = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonNormal = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonLowSpd = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonOverspd = New WindowsControlLibrary.MyControls.YNButton()
        Me.DataGridViewTotal = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ColumnVnoTotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTotalTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnStartTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnEndTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDailyDistance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDailyAcc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTotalDistance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTotalOil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnMaxSpeed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStripSave = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出TXTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChartReportMap = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.ContextMenuStripSaveMap = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.保存到文件ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存到图形ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.打印ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialogOil = New System.Windows.Forms.SaveFileDialog()
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.PanelEx1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.ProgressBarX1 = New System.Windows.Forms.ProgressBar()
        Me.LabelProgress = New WindowsControlLibrary.MyControls.YLabel()
        Me.TabControlDetails = New WindowsControlLibrary.MyControls.YTabControl()
        Me.ClassMyTabPageReportMap = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel2 = New WindowsControlLibrary.MyControls.YPanel()
        Me.ClassMyTabPageReportTable = New WindowsControlLibrary.MyControls.YTabPage()
        Me.Panel1 = New WindowsControlLibrary.MyControls.YPanel()
        CType(Me.DataGridViewTotal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripSave.SuspendLayout()
        CType(Me.ChartReportMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripSaveMap.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.TabControlDetails.SuspendLayout()
        Me.ClassMyTabPageReportMap.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ClassMyTabPageReportTable.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPowerOff
        '
        Me.ButtonPowerOff.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonPowerOff.BackColor = System.Drawing.Color.Transparent
        Me.ButtonPowerOff.BackgroundImage = CType(resources.GetObject("ButtonPowerOff.BackgroundImage"), System.Drawing.Image)
        Me.ButtonPowerOff.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonPowerOff.FlatAppearance.BorderSize = 0
        Me.ButtonPowerOff.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonPowerOff.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonPowerOff.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonPowerOff.ForeColor = System.Drawing.Color.Black
        Me.ButtonPowerOff.Location = New System.Drawing.Point(1239, 1)
        Me.ButtonPowerOff.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonPowerOff.Name = "ButtonPowerOff"
        Me.ButtonPowerOff.Size = New System.Drawing.Size(67, 30)
        Me.ButtonPowerOff.TabIndex = 10
        Me.ButtonPowerOff.Text = "熄火"
        Me.ButtonPowerOff.UseVisualStyleBackColor = False
        '
        'ButtonLoadOn
        '
        Me.ButtonLoadOn.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonLoadOn.BackColor = System.Drawing.Color.Transparent
        Me.ButtonLoadOn.BackgroundImage = CType(resources.GetObject("ButtonLoadOn.BackgroundImage"), System.Drawing.Image)
        Me.ButtonLoadOn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonLoadOn.FlatAppearance.BorderSize = 0
        Me.ButtonLoadOn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonLoadOn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonLoadOn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonLoadOn.ForeColor = System.Drawing.Color.Black
        Me.ButtonLoadOn.Location = New System.Drawing.Point(1305, 1)
        Me.ButtonLoadOn.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonLoadOn.Name = "ButtonLoadOn"
        Me.ButtonLoadOn.Size = New System.Drawing.Size(67, 30)
        Me.ButtonLoadOn.TabIndex = 9
        Me.ButtonLoadOn.Text = "加载"
        Me.ButtonLoadOn.UseVisualStyleBackColor = False
        '
        'UserControlDateTimePickerExtendReport
        '
        Me.UserControlDateTimePickerExtendReport.EndTime = New Date(2014, 2, 11, 23, 59, 59, 0)
        Me.UserControlDateTimePickerExtendReport.EndTimeString = "到2014年02月11日23时59分结束"
        Me.UserControlDateTimePickerExtendReport.Location = New System.Drawing.Point(0, 1)
        Me.UserControlDateTimePickerExtendReport.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerExtendReport.Name = "UserControlDateTimePickerExtendReport"
        Me.UserControlDateTimePickerExtendReport.ReportTotalString = "报表时间为：2014年02月11日，报表数据从2014年02月11日00时00分开始到2014年02月11日23时5" & _
            "9分结束"
        Me.UserControlDateTimePickerExtendReport.Size = New System.Drawing.Size(609, 40)
        Me.UserControlDateTimePickerExtendReport.StartTime = New Date(2014, 2, 11, 0, 0, 1, 0)
        Me.UserControlDateTimePickerExtendReport.StartTimeString = "从2014年02月11日00时00分开始"
        Me.UserControlDateTimePickerExtendReport.TabIndex = 6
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
        Me.ButtonDownLoad.Location = New System.Drawing.Point(614, 1)
        Me.ButtonDownLoad.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonDownLoad.Name = "ButtonDownLoad"
        Me.ButtonDownLoad.Size = New System.Drawing.Size(90, 30)
        Me.ButtonDownLoad.TabIndex = 4
        Me.ButtonDownLoad.Text = "下载数据"
        Me.ButtonDownLoad.UseVisualStyleBackColor = False
        '
        'ButtonAccOn
        '
        Me.ButtonAccOn.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAccOn.BackColor = System.Drawing.Color.Transparent
        Me.ButtonAccOn.BackgroundImage = CType(resources.GetObject("ButtonAccOn.BackgroundImage"), System.Drawing.Image)
        Me.ButtonAccOn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonAccOn.FlatAppearance.BorderSize = 0
        Me.ButtonAccOn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonAccOn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonAccOn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAccOn.ForeColor = System.Drawing.Color.Black
        Me.ButtonAccOn.Location = New System.Drawing.Point(1173, 1)
        Me.ButtonAccOn.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonAccOn.Name = "ButtonAccOn"
        Me.ButtonAccOn.Size = New System.Drawing.Size(67, 30)
        Me.ButtonAccOn.TabIndex = 7
        Me.ButtonAccOn.Text = "点火"
        Me.ButtonAccOn.UseVisualStyleBackColor = False
        '
        'ButtonOilAdd
        '
        Me.ButtonOilAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOilAdd.BackColor = System.Drawing.Color.Transparent
        Me.ButtonOilAdd.BackgroundImage = CType(resources.GetObject("ButtonOilAdd.BackgroundImage"), System.Drawing.Image)
        Me.ButtonOilAdd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonOilAdd.FlatAppearance.BorderSize = 0
        Me.ButtonOilAdd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonOilAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonOilAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOilAdd.ForeColor = System.Drawing.Color.Black
        Me.ButtonOilAdd.Location = New System.Drawing.Point(707, 1)
        Me.ButtonOilAdd.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonOilAdd.Name = "ButtonOilAdd"
        Me.ButtonOilAdd.Size = New System.Drawing.Size(67, 30)
        Me.ButtonOilAdd.TabIndex = 0
        Me.ButtonOilAdd.Text = "加油"
        Me.ButtonOilAdd.UseVisualStyleBackColor = False
        '
        'ButtonStop
        '
        Me.ButtonStop.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonStop.BackColor = System.Drawing.Color.Transparent
        Me.ButtonStop.BackgroundImage = CType(resources.GetObject("ButtonStop.BackgroundImage"), System.Drawing.Image)
        Me.ButtonStop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonStop.FlatAppearance.BorderSize = 0
        Me.ButtonStop.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonStop.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonStop.ForeColor = System.Drawing.Color.Black
        Me.ButtonStop.Location = New System.Drawing.Point(1107, 1)
        Me.ButtonStop.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonStop.Name = "ButtonStop"
        Me.ButtonStop.Size = New System.Drawing.Size(67, 30)
        Me.ButtonStop.TabIndex = 6
        Me.ButtonStop.Text = "停车"
        Me.ButtonStop.UseVisualStyleBackColor = False
        '
        'ButtonOilSub
        '
        Me.ButtonOilSub.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOilSub.BackColor = System.Drawing.Color.Transparent
        Me.ButtonOilSub.BackgroundImage = CType(resources.GetObject("ButtonOilSub.BackgroundImage"), System.Drawing.Image)
        Me.ButtonOilSub.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonOilSub.FlatAppearance.BorderSize = 0
        Me.ButtonOilSub.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonOilSub.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonOilSub.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOilSub.ForeColor = System.Drawing.Color.Black
        Me.ButtonOilSub.Location = New System.Drawing.Point(773, 1)
        Me.ButtonOilSub.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonOilSub.Name = "ButtonOilSub"
        Me.ButtonOilSub.Size = New System.Drawing.Size(67, 30)
        Me.ButtonOilSub.TabIndex = 1
        Me.ButtonOilSub.Text = "耗油"
        Me.ButtonOilSub.UseVisualStyleBackColor = False
        '
        'ButtonRunSpd
        '
        Me.ButtonRunSpd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonRunSpd.BackColor = System.Drawing.Color.Transparent
        Me.ButtonRunSpd.BackgroundImage = CType(resources.GetObject("ButtonRunSpd.BackgroundImage"), System.Drawing.Image)
        Me.ButtonRunSpd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonRunSpd.FlatAppearance.BorderSize = 0
        Me.ButtonRunSpd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonRunSpd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonRunSpd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRunSpd.ForeColor = System.Drawing.Color.Black
        Me.ButtonRunSpd.Location = New System.Drawing.Point(1040, 1)
        Me.ButtonRunSpd.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonRunSpd.Name = "ButtonRunSpd"
        Me.ButtonRunSpd.Size = New System.Drawing.Size(67, 30)
        Me.ButtonRunSpd.TabIndex = 5
        Me.ButtonRunSpd.Text = "行车"
        Me.ButtonRunSpd.UseVisualStyleBackColor = False
        '
        'ButtonNormal
        '
        Me.ButtonNormal.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonNormal.BackColor = System.Drawing.Color.Transparent
        Me.ButtonNormal.BackgroundImage = CType(resources.GetObject("ButtonNormal.BackgroundImage"), System.Drawing.Image)
        Me.ButtonNormal.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonNormal.FlatAppearance.BorderSize = 0
        Me.ButtonNormal.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonNormal.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonNormal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonNormal.ForeColor = System.Drawing.Color.Black
        Me.ButtonNormal.Location = New System.Drawing.Point(973, 1)
        Me.ButtonNormal.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonNormal.Name = "ButtonNormal"
        Me.ButtonNormal.Size = New System.Drawing.Size(67, 30)
        Me.ButtonNormal.TabIndex = 4
        Me.ButtonNormal.Text = "常速"
        Me.ButtonNormal.UseVisualStyleBackColor = False
        '
        'ButtonLowSpd
        '
        Me.ButtonLowSpd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonLowSpd.BackColor = System.Drawing.Color.Transparent
        Me.ButtonLowSpd.BackgroundImage = CType(resources.GetObject("ButtonLowSpd.BackgroundImage"), System.Drawing.Image)
        Me.ButtonLowSpd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonLowSpd.FlatAppearance.BorderSize = 0
        Me.ButtonLowSpd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonLowSpd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonLowSpd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonLowSpd.ForeColor = System.Drawing.Color.Black
        Me.ButtonLowSpd.Location = New System.Drawing.Point(840, 1)
        Me.ButtonLowSpd.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonLowSpd.Name = "ButtonLowSpd"
        Me.ButtonLowSpd.Size = New System.Drawing.Size(67, 30)
        Me.ButtonLowSpd.TabIndex = 2
        Me.ButtonLowSpd.Text = "怠速"
        Me.ButtonLowSpd.UseVisualStyleBackColor = False
        '
        'ButtonOverspd
        '
        Me.ButtonOverspd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOverspd.BackColor = System.Drawing.Color.Transparent
        Me.ButtonOverspd.BackgroundImage = CType(resources.GetObject("ButtonOverspd.BackgroundImage"), System.Drawing.Image)
        Me.ButtonOverspd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonOverspd.FlatAppearance.BorderSize = 0
        Me.ButtonOverspd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonOverspd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonOverspd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOverspd.ForeColor = System.Drawing.Color.Black
        Me.ButtonOverspd.Location = New System.Drawing.Point(907, 1)
        Me.ButtonOverspd.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonOverspd.Name = "ButtonOverspd"
        Me.ButtonOverspd.Size = New System.Drawing.Size(67, 30)
        Me.ButtonOverspd.TabIndex = 3
        Me.ButtonOverspd.Text = "超速"
        Me.ButtonOverspd.UseVisualStyleBackColor = False
        '
        'DataGridViewTotal
        '
        Me.DataGridViewTotal.AllowUserToAddRows = False
        Me.DataGridViewTotal.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.DataGridViewTotal.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTotal.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewTotal.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewTotal.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnVnoTotal, Me.ColumnTotalTime, Me.ColumnStartTime, Me.ColumnEndTime, Me.ColumnDailyDistance, Me.ColumnDailyAcc, Me.ColumnTotalDistance, Me.ColumnTotalOil, Me.ColumnMaxSpeed})
        Me.DataGridViewTotal.ContextMenuStrip = Me.ContextMenuStripSave
        Me.DataGridViewTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewTotal.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridViewTotal.EnableHeadersVisualStyles = False
        Me.DataGridViewTotal.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewTotal.Location = New System.Drawing.Point(1, 1)
        Me.DataGridViewTotal.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridViewTotal.MultiSelect = False
        Me.DataGridViewTotal.Name = "DataGridViewTotal"
        Me.DataGridViewTotal.ReadOnly = True
        Me.DataGridViewTotal.RowTemplate.Height = 23
        Me.DataGridViewTotal.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewTotal.ShowEditingIcon = False
        Me.DataGridViewTotal.Size = New System.Drawing.Size(1544, 554)
        Me.DataGridViewTotal.TabIndex = 0
        '
        'ColumnVnoTotal
        '
        Me.ColumnVnoTotal.HeaderText = "车牌号"
        Me.ColumnVnoTotal.Name = "ColumnVnoTotal"
        Me.ColumnVnoTotal.ReadOnly = True
        Me.ColumnVnoTotal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnVnoTotal.Width = 120
        '
        'ColumnTotalTime
        '
        Me.ColumnTotalTime.HeaderText = "统计时间"
        Me.ColumnTotalTime.Name = "ColumnTotalTime"
        Me.ColumnTotalTime.ReadOnly = True
        Me.ColumnTotalTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnTotalTime.Width = 120
        '
        'ColumnStartTime
        '
        Me.ColumnStartTime.HeaderText = "开始日期"
        Me.ColumnStartTime.Name = "ColumnStartTime"
        Me.ColumnStartTime.ReadOnly = True
        Me.ColumnStartTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnStartTime.Width = 120
        '
        'ColumnEndTime
        '
        Me.ColumnEndTime.HeaderText = "结束日期"
        Me.ColumnEndTime.Name = "ColumnEndTime"
        Me.ColumnEndTime.ReadOnly = True
        Me.ColumnEndTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnEndTime.Width = 120
        '
        'ColumnDailyDistance
        '
        Me.ColumnDailyDistance.HeaderText = "日里程"
        Me.ColumnDailyDistance.Name = "ColumnDailyDistance"
        Me.ColumnDailyDistance.ReadOnly = True
        Me.ColumnDailyDistance.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnDailyDistance.Width = 120
        '
        'ColumnDailyAcc
        '
        Me.ColumnDailyAcc.HeaderText = "日点火"
        Me.ColumnDailyAcc.Name = "ColumnDailyAcc"
        Me.ColumnDailyAcc.ReadOnly = True
        Me.ColumnDailyAcc.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnDailyAcc.Width = 120
        '
        'ColumnTotalDistance
        '
        Me.ColumnTotalDistance.HeaderText = "总里程"
        Me.ColumnTotalDistance.Name = "ColumnTotalDistance"
        Me.ColumnTotalDistance.ReadOnly = True
        Me.ColumnTotalDistance.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnTotalDistance.Width = 120
        '
        'ColumnTotalOil
        '
        Me.ColumnTotalOil.HeaderText = "总耗油"
        Me.ColumnTotalOil.Name = "ColumnTotalOil"
        Me.ColumnTotalOil.ReadOnly = True
        Me.ColumnTotalOil.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnTotalOil.Width = 120
        '
        'ColumnMaxSpeed
        '
        Me.ColumnMaxSpeed.HeaderText = "最大速度"
        Me.ColumnMaxSpeed.Name = "ColumnMaxSpeed"
        Me.ColumnMaxSpeed.ReadOnly = True
        Me.ColumnMaxSpeed.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnMaxSpeed.Visible = False
        '
        'ContextMenuStripSave
        '
        Me.ContextMenuStripSave.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemSave, Me.导出TXTToolStripMenuItem})
        Me.ContextMenuStripSave.Name = "ContextMenuStripSave"
        Me.ContextMenuStripSave.Size = New System.Drawing.Size(145, 48)
        '
        'ToolStripMenuItemSave
        '
        Me.ToolStripMenuItemSave.Name = "ToolStripMenuItemSave"
        Me.ToolStripMenuItemSave.Size = New System.Drawing.Size(144, 22)
        Me.ToolStripMenuItemSave.Text = "导出EXCEL"
        '
        '导出TXTToolStripMenuItem
        '
        Me.导出TXTToolStripMenuItem.Name = "导出TXTToolStripMenuItem"
        Me.导出TXTToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.导出TXTToolStripMenuItem.Text = "导出TXT"
        '
        'ChartReportMap
        '
        Me.ChartReportMap.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ChartReportMap.BackGradientStyle = System.Windows.Forms.DataVisualization.Charting.GradientStyle.DiagonalRight
        ChartArea1.Name = "ChartAreaMain"
        Me.ChartReportMap.ChartAreas.Add(ChartArea1)
        Me.ChartReportMap.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.Name = "Legend1"
        Me.ChartReportMap.Legends.Add(Legend1)
        Me.ChartReportMap.Location = New System.Drawing.Point(1, 1)
        Me.ChartReportMap.Margin = New System.Windows.Forms.Padding(4)
        Me.ChartReportMap.Name = "ChartReportMap"
        Series1.ChartArea = "ChartAreaMain"
        Series1.Legend = "Legend1"
        Series1.LegendText = "开始值"
        Series1.Name = "SeriesStartValue"
        Series2.ChartArea = "ChartAreaMain"
        Series2.Legend = "Legend1"
        Series2.LegendText = "结束值"
        Series2.Name = "SeriesEndValue"
        Me.ChartReportMap.Series.Add(Series1)
        Me.ChartReportMap.Series.Add(Series2)
        Me.ChartReportMap.Size = New System.Drawing.Size(1550, 560)
        Me.ChartReportMap.TabIndex = 0
        Me.ChartReportMap.Text = "Chart1"
        '
        'ContextMenuStripSaveMap
        '
        Me.ContextMenuStripSaveMap.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.保存到文件ToolStripMenuItem, Me.保存到图形ToolStripMenuItem, Me.打印ToolStripMenuItem})
        Me.ContextMenuStripSaveMap.Name = "ContextMenuStripSaveMap"
        Me.ContextMenuStripSaveMap.Size = New System.Drawing.Size(150, 70)
        '
        '保存到文件ToolStripMenuItem
        '
        Me.保存到文件ToolStripMenuItem.Name = "保存到文件ToolStripMenuItem"
        Me.保存到文件ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.保存到文件ToolStripMenuItem.Text = "保存到文件"
        '
        '保存到图形ToolStripMenuItem
        '
        Me.保存到图形ToolStripMenuItem.Name = "保存到图形ToolStripMenuItem"
        Me.保存到图形ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.保存到图形ToolStripMenuItem.Text = "保存到图形"
        '
        '打印ToolStripMenuItem
        '
        Me.打印ToolStripMenuItem.Name = "打印ToolStripMenuItem"
        Me.打印ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.打印ToolStripMenuItem.Text = "打印"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.PanelEx1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ProgressBarX1, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelProgress, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControlDetails, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1560, 661)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'PanelEx1
        '
        Me.PanelEx1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.SetColumnSpan(Me.PanelEx1, 2)
        Me.PanelEx1.Controls.Add(Me.ButtonPowerOff)
        Me.PanelEx1.Controls.Add(Me.UserControlDateTimePickerExtendReport)
        Me.PanelEx1.Controls.Add(Me.ButtonLoadOn)
        Me.PanelEx1.Controls.Add(Me.ButtonDownLoad)
        Me.PanelEx1.Controls.Add(Me.ButtonOverspd)
        Me.PanelEx1.Controls.Add(Me.ButtonAccOn)
        Me.PanelEx1.Controls.Add(Me.ButtonLowSpd)
        Me.PanelEx1.Controls.Add(Me.ButtonOilAdd)
        Me.PanelEx1.Controls.Add(Me.ButtonNormal)
        Me.PanelEx1.Controls.Add(Me.ButtonStop)
        Me.PanelEx1.Controls.Add(Me.ButtonRunSpd)
        Me.PanelEx1.Controls.Add(Me.ButtonOilSub)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(3, 3)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(1554, 34)
        Me.PanelEx1.TabIndex = 0
        '
        'ProgressBarX1
        '
        Me.ProgressBarX1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgressBarX1.Location = New System.Drawing.Point(783, 634)
        Me.ProgressBarX1.Name = "ProgressBarX1"
        Me.ProgressBarX1.Size = New System.Drawing.Size(774, 24)
        Me.ProgressBarX1.TabIndex = 3
        Me.ProgressBarX1.Text = "ProgressBarX1"
        '
        'LabelProgress
        '
        Me.LabelProgress.BackColor = System.Drawing.Color.Transparent
        Me.LabelProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelProgress.Location = New System.Drawing.Point(3, 631)
        Me.LabelProgress.Name = "LabelProgress"
        Me.LabelProgress.Size = New System.Drawing.Size(774, 30)
        Me.LabelProgress.TabIndex = 4
        Me.LabelProgress.Text = "进度"
        '
        'TabControlDetails
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.TabControlDetails, 2)
        Me.TabControlDetails.Controls.Add(Me.ClassMyTabPageReportMap)
        Me.TabControlDetails.Controls.Add(Me.ClassMyTabPageReportTable)
        Me.TabControlDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlDetails.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControlDetails.ForeColor = System.Drawing.Color.Black
        Me.TabControlDetails.Location = New System.Drawing.Point(3, 43)
        Me.TabControlDetails.Name = "TabControlDetails"
        Me.TabControlDetails.SelectedIndex = 1
        Me.TabControlDetails.Size = New System.Drawing.Size(1554, 585)
        Me.TabControlDetails.TabIndex = 5
        Me.TabControlDetails.Text = "TabControl1"
        '
        'ClassMyTabPageReportMap
        '
        Me.ClassMyTabPageReportMap.Controls.Add(Me.Panel2)
        Me.ClassMyTabPageReportMap.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageReportMap.Location = New System.Drawing.Point(1, 22)
        Me.ClassMyTabPageReportMap.Name = "ClassMyTabPageReportMap"
        Me.ClassMyTabPageReportMap.Size = New System.Drawing.Size(1552, 562)
        Me.ClassMyTabPageReportMap.TabIndex = 1
        Me.ClassMyTabPageReportMap.Text = "图"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ChartReportMap)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel2.Size = New System.Drawing.Size(1552, 562)
        Me.Panel2.TabIndex = 2
        '
        'ClassMyTabPageReportTable
        '
        Me.ClassMyTabPageReportTable.Controls.Add(Me.Panel1)
        Me.ClassMyTabPageReportTable.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageReportTable.Location = New System.Drawing.Point(1, 22)
        Me.ClassMyTabPageReportTable.Name = "ClassMyTabPageReportTable"
        Me.ClassMyTabPageReportTable.Size = New System.Drawing.Size(1552, 562)
        Me.ClassMyTabPageReportTable.TabIndex = 0
        Me.ClassMyTabPageReportTable.Text = "报表"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.DataGridViewTotal)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel1.Size = New System.Drawing.Size(1546, 556)
        Me.Panel1.TabIndex = 1
        '
        'FormMutiReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1560, 661)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = Global.Pelnera.My.Resources.Resources.gpsico
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormMutiReport"
        Me.TabText = "报表统计"
        Me.Text = "报表统计"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.DataGridViewTotal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripSave.ResumeLayout(False)
        CType(Me.ChartReportMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripSaveMap.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.TabControlDetails.ResumeLayout(False)
        Me.ClassMyTabPageReportMap.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ClassMyTabPageReportTable.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonDownLoad As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ContextMenuStripSave As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 编号DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VnoDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SpeedDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LongitudeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LatitudeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DirectionDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PlanettimeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IsnavigationDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UserControlDateTimePickerExtendReport As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents 导出TXTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonAccOn As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonStop As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonRunSpd As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonNormal As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonOverspd As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonLowSpd As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonOilSub As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonOilAdd As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ContextMenuStripSaveMap As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 保存到文件ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存到图形ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 打印ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialogOil As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ColumnVnoTotal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTotalTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnStartTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnEndTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDailyDistance As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDailyAcc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTotalDistance As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTotalOil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnMaxSpeed As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents ChartReportMap As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents ButtonLoadOn As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonPowerOff As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents DataGridViewTotal As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents TableLayoutPanel1 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents PanelEx1 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents ProgressBarX1 As System.Windows.Forms.ProgressBar
    Friend WithEvents TabControlDetails As WindowsControlLibrary.MyControls.YTabControl
    Friend WithEvents Panel2 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents ClassMyTabPageReportMap As WindowsControlLibrary.MyControls.YTabPage
    Friend WithEvents Panel1 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents ClassMyTabPageReportTable As WindowsControlLibrary.MyControls.YTabPage
    Friend WithEvents LabelProgress As WindowsControlLibrary.MyControls.YLabel
End Class
