<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormExtendReport
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormExtendReport))
        Me.UserControlDateTimePickerExtendReport = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.ButtonMonthReport = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonDownLoad = New WindowsControlLibrary.MyControls.YNButton()
        Me.DataGridViewTotal = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ContextMenuStripSave = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出TXTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelEx1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.PanelEx2 = New WindowsControlLibrary.MyControls.YPanel()
        Me.LabelProgress = New WindowsControlLibrary.MyControls.YLabel()
        Me.ColumnGroupName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnVnoTotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTotalTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnStartTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnEndTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDailyDistance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDailyAcc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTotalDistance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTotalOil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnMaxSpeed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridViewTotal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripSave.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelEx2.SuspendLayout()
        Me.SuspendLayout()
        '
        'UserControlDateTimePickerExtendReport
        '
        Me.UserControlDateTimePickerExtendReport.EndTime = New Date(2015, 12, 31, 23, 59, 59, 0)
        Me.UserControlDateTimePickerExtendReport.EndTimeString = "到2015年12月31日23时59分结束"
        Me.UserControlDateTimePickerExtendReport.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDateTimePickerExtendReport.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerExtendReport.Name = "UserControlDateTimePickerExtendReport"
        Me.UserControlDateTimePickerExtendReport.ReportTotalString = "报表时间为：2015年12月31日，报表数据从2015年12月31日00时00分开始到2015年12月31日23" & _
    "时59分结束"
        Me.UserControlDateTimePickerExtendReport.Size = New System.Drawing.Size(460, 32)
        Me.UserControlDateTimePickerExtendReport.StartTime = New Date(2015, 12, 31, 0, 0, 1, 0)
        Me.UserControlDateTimePickerExtendReport.StartTimeString = "从2015年12月31日00时00分开始"
        Me.UserControlDateTimePickerExtendReport.TabIndex = 6
        '
        'ButtonMonthReport
        '
        Me.ButtonMonthReport.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMonthReport.BackColor = System.Drawing.Color.Transparent
        Me.ButtonMonthReport.BackgroundImage = CType(resources.GetObject("ButtonMonthReport.BackgroundImage"), System.Drawing.Image)
        Me.ButtonMonthReport.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonMonthReport.Enabled = False
        Me.ButtonMonthReport.FlatAppearance.BorderSize = 0
        Me.ButtonMonthReport.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonMonthReport.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonMonthReport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMonthReport.ForeColor = System.Drawing.Color.Black
        Me.ButtonMonthReport.Location = New System.Drawing.Point(545, 2)
        Me.ButtonMonthReport.Name = "ButtonMonthReport"
        Me.ButtonMonthReport.Size = New System.Drawing.Size(68, 24)
        Me.ButtonMonthReport.TabIndex = 5
        Me.ButtonMonthReport.Text = "所有车报表"
        Me.ButtonMonthReport.UseVisualStyleBackColor = False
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
        Me.ButtonDownLoad.Location = New System.Drawing.Point(464, 2)
        Me.ButtonDownLoad.Name = "ButtonDownLoad"
        Me.ButtonDownLoad.Size = New System.Drawing.Size(68, 24)
        Me.ButtonDownLoad.TabIndex = 4
        Me.ButtonDownLoad.Text = "下载数据"
        Me.ButtonDownLoad.UseVisualStyleBackColor = False
        '
        'DataGridViewTotal
        '
        Me.DataGridViewTotal.AllowUserToAddRows = False
        Me.DataGridViewTotal.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.DataGridViewTotal.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewTotal.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTotal.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewTotal.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewTotal.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnGroupName, Me.ColumnVnoTotal, Me.ColumnTotalTime, Me.ColumnStartTime, Me.ColumnEndTime, Me.ColumnDailyDistance, Me.ColumnDailyAcc, Me.ColumnTotalDistance, Me.ColumnTotalOil, Me.ColumnMaxSpeed})
        Me.DataGridViewTotal.ContextMenuStrip = Me.ContextMenuStripSave
        Me.DataGridViewTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewTotal.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridViewTotal.EnableHeadersVisualStyles = False
        Me.DataGridViewTotal.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewTotal.Location = New System.Drawing.Point(0, 0)
        Me.DataGridViewTotal.MultiSelect = False
        Me.DataGridViewTotal.Name = "DataGridViewTotal"
        Me.DataGridViewTotal.ReadOnly = True
        Me.DataGridViewTotal.RowTemplate.Height = 23
        Me.DataGridViewTotal.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewTotal.Size = New System.Drawing.Size(870, 384)
        Me.DataGridViewTotal.TabIndex = 0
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
        'PanelEx1
        '
        Me.PanelEx1.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx1.Controls.Add(Me.ButtonMonthReport)
        Me.PanelEx1.Controls.Add(Me.UserControlDateTimePickerExtendReport)
        Me.PanelEx1.Controls.Add(Me.ButtonDownLoad)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(2, 2)
        Me.PanelEx1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(870, 28)
        Me.PanelEx1.TabIndex = 1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.PanelEx1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelEx2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelProgress, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(874, 444)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'PanelEx2
        '
        Me.PanelEx2.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx2.Controls.Add(Me.DataGridViewTotal)
        Me.PanelEx2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx2.Location = New System.Drawing.Point(2, 34)
        Me.PanelEx2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.PanelEx2.Name = "PanelEx2"
        Me.PanelEx2.Size = New System.Drawing.Size(870, 384)
        Me.PanelEx2.TabIndex = 2
        Me.PanelEx2.Text = "PanelEx2"
        '
        'LabelProgress
        '
        Me.LabelProgress.BackColor = System.Drawing.Color.Transparent
        Me.LabelProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelProgress.Location = New System.Drawing.Point(2, 420)
        Me.LabelProgress.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelProgress.Name = "LabelProgress"
        Me.LabelProgress.Size = New System.Drawing.Size(870, 24)
        Me.LabelProgress.TabIndex = 3
        Me.LabelProgress.Text = "状态"
        '
        'ColumnGroupName
        '
        Me.ColumnGroupName.HeaderText = "分组名称"
        Me.ColumnGroupName.Name = "ColumnGroupName"
        Me.ColumnGroupName.ReadOnly = True
        '
        'ColumnVnoTotal
        '
        Me.ColumnVnoTotal.HeaderText = "车牌号"
        Me.ColumnVnoTotal.Name = "ColumnVnoTotal"
        Me.ColumnVnoTotal.ReadOnly = True
        '
        'ColumnTotalTime
        '
        Me.ColumnTotalTime.HeaderText = "统计流量"
        Me.ColumnTotalTime.Name = "ColumnTotalTime"
        Me.ColumnTotalTime.ReadOnly = True
        '
        'ColumnStartTime
        '
        Me.ColumnStartTime.HeaderText = "开始日期"
        Me.ColumnStartTime.Name = "ColumnStartTime"
        Me.ColumnStartTime.ReadOnly = True
        '
        'ColumnEndTime
        '
        Me.ColumnEndTime.HeaderText = "结束日期"
        Me.ColumnEndTime.Name = "ColumnEndTime"
        Me.ColumnEndTime.ReadOnly = True
        '
        'ColumnDailyDistance
        '
        Me.ColumnDailyDistance.HeaderText = "日里程"
        Me.ColumnDailyDistance.Name = "ColumnDailyDistance"
        Me.ColumnDailyDistance.ReadOnly = True
        '
        'ColumnDailyAcc
        '
        Me.ColumnDailyAcc.HeaderText = "日点火"
        Me.ColumnDailyAcc.Name = "ColumnDailyAcc"
        Me.ColumnDailyAcc.ReadOnly = True
        '
        'ColumnTotalDistance
        '
        Me.ColumnTotalDistance.HeaderText = "总里程"
        Me.ColumnTotalDistance.Name = "ColumnTotalDistance"
        Me.ColumnTotalDistance.ReadOnly = True
        '
        'ColumnTotalOil
        '
        Me.ColumnTotalOil.HeaderText = "总耗油"
        Me.ColumnTotalOil.Name = "ColumnTotalOil"
        Me.ColumnTotalOil.ReadOnly = True
        '
        'ColumnMaxSpeed
        '
        Me.ColumnMaxSpeed.HeaderText = "最大速度"
        Me.ColumnMaxSpeed.Name = "ColumnMaxSpeed"
        Me.ColumnMaxSpeed.ReadOnly = True
        Me.ColumnMaxSpeed.Visible = False
        '
        'FormExtendReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(874, 444)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Name = "FormExtendReport"
        Me.TabText = "报表统计"
        Me.Text = "报表统计"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.DataGridViewTotal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripSave.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PanelEx2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonDownLoad As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ContextMenuStripSave As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonMonthReport As WindowsControlLibrary.MyControls.YNButton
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
    Friend WithEvents DataGridViewTotal As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents PanelEx1 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents TableLayoutPanel1 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents PanelEx2 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents LabelProgress As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ColumnGroupName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnVnoTotal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTotalTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnStartTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnEndTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDailyDistance As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDailyAcc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTotalDistance As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTotalOil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnMaxSpeed As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
