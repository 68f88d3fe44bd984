<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormReport))
        Me.ContextMenuStripSave = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出TXTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataGridViewTotal = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ButtonDownLoad = New WindowsControlLibrary.MyControls.YNButton()
        Me.UserControlDateTimePickerReport = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.PanelEx1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.YLabelReportTime = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelProgress = New WindowsControlLibrary.MyControls.YLabel()
        Me.ColumnGroupName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnVnoTotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTotalTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTotalDrivingTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDrivingRate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTotalDistance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTotalEmptyOil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTotalOil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAvgSpeed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStripSave.SuspendLayout()
        CType(Me.DataGridViewTotal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStripSave
        '
        Me.ContextMenuStripSave.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemSave, Me.导出TXTToolStripMenuItem})
        Me.ContextMenuStripSave.Name = "ContextMenuStripSave"
        Me.ContextMenuStripSave.Size = New System.Drawing.Size(125, 48)
        '
        'ToolStripMenuItemSave
        '
        Me.ToolStripMenuItemSave.Name = "ToolStripMenuItemSave"
        Me.ToolStripMenuItemSave.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItemSave.Text = "导出EXCEL"
        '
        '导出TXTToolStripMenuItem
        '
        Me.导出TXTToolStripMenuItem.Name = "导出TXTToolStripMenuItem"
        Me.导出TXTToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.导出TXTToolStripMenuItem.Text = "导出TXT"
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
        Me.DataGridViewTotal.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnGroupName, Me.ColumnVnoTotal, Me.ColumnTotalTime, Me.ColumnTotalDrivingTime, Me.ColumnDrivingRate, Me.ColumnTotalDistance, Me.ColumnTotalEmptyOil, Me.ColumnTotalOil, Me.ColumnAvgSpeed})
        Me.DataGridViewTotal.ContextMenuStrip = Me.ContextMenuStripSave
        Me.DataGridViewTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewTotal.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridViewTotal.EnableHeadersVisualStyles = False
        Me.DataGridViewTotal.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewTotal.Location = New System.Drawing.Point(3, 35)
        Me.DataGridViewTotal.MultiSelect = False
        Me.DataGridViewTotal.Name = "DataGridViewTotal"
        Me.DataGridViewTotal.ReadOnly = True
        Me.DataGridViewTotal.RowTemplate.Height = 23
        Me.DataGridViewTotal.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewTotal.Size = New System.Drawing.Size(868, 382)
        Me.DataGridViewTotal.TabIndex = 0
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
        Me.ButtonDownLoad.Location = New System.Drawing.Point(462, 2)
        Me.ButtonDownLoad.Name = "ButtonDownLoad"
        Me.ButtonDownLoad.Size = New System.Drawing.Size(68, 24)
        Me.ButtonDownLoad.TabIndex = 4
        Me.ButtonDownLoad.Text = "下载数据"
        Me.ButtonDownLoad.UseVisualStyleBackColor = False
        '
        'UserControlDateTimePickerReport
        '
        Me.UserControlDateTimePickerReport.EndTime = New Date(2016, 2, 22, 23, 59, 59, 0)
        Me.UserControlDateTimePickerReport.EndTimeString = "到2016年02月22日23时59分结束"
        Me.UserControlDateTimePickerReport.Location = New System.Drawing.Point(0, 1)
        Me.UserControlDateTimePickerReport.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerReport.Name = "UserControlDateTimePickerReport"
        Me.UserControlDateTimePickerReport.ReportTotalString = "报表时间为：2016年02月22日，报表数据从2016年02月22日00时00分开始到2016年02月22日23时5" & _
    "9分结束"
        Me.UserControlDateTimePickerReport.Size = New System.Drawing.Size(458, 32)
        Me.UserControlDateTimePickerReport.StartTime = New Date(2016, 2, 22, 0, 0, 1, 0)
        Me.UserControlDateTimePickerReport.StartTimeString = "从2016年02月22日00时00分开始"
        Me.UserControlDateTimePickerReport.TabIndex = 6
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.DataGridViewTotal, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelEx1, 0, 0)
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
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'PanelEx1
        '
        Me.PanelEx1.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx1.Controls.Add(Me.YLabelReportTime)
        Me.PanelEx1.Controls.Add(Me.ButtonDownLoad)
        Me.PanelEx1.Controls.Add(Me.UserControlDateTimePickerReport)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(2, 2)
        Me.PanelEx1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(870, 28)
        Me.PanelEx1.TabIndex = 0
        '
        'YLabelReportTime
        '
        Me.YLabelReportTime.BackColor = System.Drawing.Color.Transparent
        Me.YLabelReportTime.Location = New System.Drawing.Point(535, 6)
        Me.YLabelReportTime.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.YLabelReportTime.Name = "YLabelReportTime"
        Me.YLabelReportTime.Size = New System.Drawing.Size(332, 18)
        Me.YLabelReportTime.TabIndex = 7
        Me.YLabelReportTime.Text = "报表时间"
        '
        'LabelProgress
        '
        Me.LabelProgress.BackColor = System.Drawing.Color.Transparent
        Me.LabelProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelProgress.Location = New System.Drawing.Point(2, 420)
        Me.LabelProgress.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelProgress.Name = "LabelProgress"
        Me.LabelProgress.Size = New System.Drawing.Size(870, 24)
        Me.LabelProgress.TabIndex = 1
        Me.LabelProgress.Text = "进度"
        '
        'ColumnGroupName
        '
        Me.ColumnGroupName.HeaderText = "组名"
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
        Me.ColumnTotalTime.HeaderText = "总时间"
        Me.ColumnTotalTime.Name = "ColumnTotalTime"
        Me.ColumnTotalTime.ReadOnly = True
        '
        'ColumnTotalDrivingTime
        '
        Me.ColumnTotalDrivingTime.HeaderText = "行车时间"
        Me.ColumnTotalDrivingTime.Name = "ColumnTotalDrivingTime"
        Me.ColumnTotalDrivingTime.ReadOnly = True
        '
        'ColumnDrivingRate
        '
        Me.ColumnDrivingRate.HeaderText = "行车率"
        Me.ColumnDrivingRate.Name = "ColumnDrivingRate"
        Me.ColumnDrivingRate.ReadOnly = True
        '
        'ColumnTotalDistance
        '
        Me.ColumnTotalDistance.HeaderText = "总里程"
        Me.ColumnTotalDistance.Name = "ColumnTotalDistance"
        Me.ColumnTotalDistance.ReadOnly = True
        '
        'ColumnTotalEmptyOil
        '
        Me.ColumnTotalEmptyOil.HeaderText = "参考油耗"
        Me.ColumnTotalEmptyOil.Name = "ColumnTotalEmptyOil"
        Me.ColumnTotalEmptyOil.ReadOnly = True
        '
        'ColumnTotalOil
        '
        Me.ColumnTotalOil.HeaderText = "总耗油"
        Me.ColumnTotalOil.Name = "ColumnTotalOil"
        Me.ColumnTotalOil.ReadOnly = True
        '
        'ColumnAvgSpeed
        '
        Me.ColumnAvgSpeed.HeaderText = "平均速度"
        Me.ColumnAvgSpeed.Name = "ColumnAvgSpeed"
        Me.ColumnAvgSpeed.ReadOnly = True
        '
        'FormReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(874, 444)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = My.Resources.Resources.gpsico
        Me.Name = "FormReport"
        Me.TabText = "报表统计"
        Me.Text = "报表统计"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ContextMenuStripSave.ResumeLayout(False)
        CType(Me.DataGridViewTotal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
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
    Friend WithEvents 导出TXTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserControlDateTimePickerReport As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents ButtonDownLoad As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents DataGridViewTotal As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents TableLayoutPanel1 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents PanelEx1 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents LabelProgress As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents YLabelReportTime As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ColumnGroupName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnVnoTotal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTotalTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTotalDrivingTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDrivingRate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTotalDistance As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTotalEmptyOil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTotalOil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnAvgSpeed As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
