<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormZoneAlertReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormZoneAlertReport))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.Panel1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.ButtonDownload = New WindowsControlLibrary.MyControls.YNButton()
        Me.UserControlDateTimePicker1 = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.StatusStripAlertReport = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DataGridViewZoneAlertReport = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ColumnVno = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnZoneName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnInZoneTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOutZoneTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnZoneInStayTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnZoneOutStayTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.导出TXTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出EXCELToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.StatusStripAlertReport.SuspendLayout()
        CType(Me.DataGridViewZoneAlertReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.StatusStripAlertReport, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.DataGridViewZoneAlertReport, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1105, 526)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonDownload)
        Me.Panel1.Controls.Add(Me.UserControlDateTimePicker1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(4, 4)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1097, 32)
        Me.Panel1.TabIndex = 0
        '
        'ButtonDownload
        '
        Me.ButtonDownload.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDownload.BackColor = System.Drawing.Color.Transparent
        Me.ButtonDownload.BackgroundImage = CType(resources.GetObject("ButtonDownload.BackgroundImage"), System.Drawing.Image)
        Me.ButtonDownload.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonDownload.FlatAppearance.BorderSize = 0
        Me.ButtonDownload.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonDownload.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonDownload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDownload.ForeColor = System.Drawing.Color.Black
        Me.ButtonDownload.Location = New System.Drawing.Point(617, 1)
        Me.ButtonDownload.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonDownload.Name = "ButtonDownload"
        Me.ButtonDownload.Size = New System.Drawing.Size(90, 30)
        Me.ButtonDownload.TabIndex = 1
        Me.ButtonDownload.Text = "下载"
        Me.ButtonDownload.UseVisualStyleBackColor = False
        '
        'UserControlDateTimePicker1
        '
        Me.UserControlDateTimePicker1.EndTime = New Date(2014, 2, 11, 23, 59, 59, 0)
        Me.UserControlDateTimePicker1.EndTimeString = "到2014年02月11日23时59分结束"
        Me.UserControlDateTimePicker1.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDateTimePicker1.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePicker1.Name = "UserControlDateTimePicker1"
        Me.UserControlDateTimePicker1.ReportTotalString = "报表时间为：2014年02月11日，报表数据从2014年02月11日00时00分开始到2014年02月11日23时59分结束" & _
    ""
        Me.UserControlDateTimePicker1.Size = New System.Drawing.Size(611, 40)
        Me.UserControlDateTimePicker1.StartTime = New Date(2014, 2, 11, 0, 0, 1, 0)
        Me.UserControlDateTimePicker1.StartTimeString = "从2014年02月11日00时00分开始"
        Me.UserControlDateTimePicker1.TabIndex = 0
        '
        'StatusStripAlertReport
        '
        Me.StatusStripAlertReport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStripAlertReport.Location = New System.Drawing.Point(0, 504)
        Me.StatusStripAlertReport.Name = "StatusStripAlertReport"
        Me.StatusStripAlertReport.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStripAlertReport.Size = New System.Drawing.Size(1105, 22)
        Me.StatusStripAlertReport.TabIndex = 1
        Me.StatusStripAlertReport.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(37, 17)
        Me.ToolStripStatusLabel1.Text = "状态"
        '
        'DataGridViewZoneAlertReport
        '
        Me.DataGridViewZoneAlertReport.AllowUserToAddRows = False
        Me.DataGridViewZoneAlertReport.AllowUserToDeleteRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        Me.DataGridViewZoneAlertReport.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewZoneAlertReport.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewZoneAlertReport.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewZoneAlertReport.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnVno, Me.ColumnZoneName, Me.ColumnInZoneTime, Me.ColumnOutZoneTime, Me.ColumnZoneInStayTime, Me.ColumnZoneOutStayTime})
        Me.DataGridViewZoneAlertReport.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridViewZoneAlertReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewZoneAlertReport.EnableHeadersVisualStyles = False
        Me.DataGridViewZoneAlertReport.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewZoneAlertReport.Location = New System.Drawing.Point(4, 44)
        Me.DataGridViewZoneAlertReport.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridViewZoneAlertReport.Name = "DataGridViewZoneAlertReport"
        Me.DataGridViewZoneAlertReport.RowHeadersWidth = 60
        Me.DataGridViewZoneAlertReport.RowTemplate.Height = 23
        Me.DataGridViewZoneAlertReport.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewZoneAlertReport.Size = New System.Drawing.Size(1097, 448)
        Me.DataGridViewZoneAlertReport.TabIndex = 2
        '
        'ColumnVno
        '
        Me.ColumnVno.HeaderText = "车牌号"
        Me.ColumnVno.Name = "ColumnVno"
        '
        'ColumnZoneName
        '
        Me.ColumnZoneName.HeaderText = "区域名称"
        Me.ColumnZoneName.Name = "ColumnZoneName"
        '
        'ColumnInZoneTime
        '
        Me.ColumnInZoneTime.HeaderText = "入区域时间"
        Me.ColumnInZoneTime.Name = "ColumnInZoneTime"
        Me.ColumnInZoneTime.Width = 140
        '
        'ColumnOutZoneTime
        '
        Me.ColumnOutZoneTime.HeaderText = "出区域时间"
        Me.ColumnOutZoneTime.Name = "ColumnOutZoneTime"
        Me.ColumnOutZoneTime.Width = 140
        '
        'ColumnZoneInStayTime
        '
        Me.ColumnZoneInStayTime.HeaderText = "区域内停留时长"
        Me.ColumnZoneInStayTime.Name = "ColumnZoneInStayTime"
        Me.ColumnZoneInStayTime.Width = 140
        '
        'ColumnZoneOutStayTime
        '
        Me.ColumnZoneOutStayTime.HeaderText = "区域外停留时长"
        Me.ColumnZoneOutStayTime.Name = "ColumnZoneOutStayTime"
        Me.ColumnZoneOutStayTime.Width = 140
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.导出TXTToolStripMenuItem, Me.导出EXCELToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(125, 48)
        '
        '导出TXTToolStripMenuItem
        '
        Me.导出TXTToolStripMenuItem.Name = "导出TXTToolStripMenuItem"
        Me.导出TXTToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.导出TXTToolStripMenuItem.Text = "导出TXT"
        '
        '导出EXCELToolStripMenuItem
        '
        Me.导出EXCELToolStripMenuItem.Name = "导出EXCELToolStripMenuItem"
        Me.导出EXCELToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.导出EXCELToolStripMenuItem.Text = "导出EXCEL"
        '
        'FormZoneAlertReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1105, 526)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormZoneAlertReport"
        Me.TabText = "区域报警统计"
        Me.Text = "区域报警统计"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.StatusStripAlertReport.ResumeLayout(False)
        Me.StatusStripAlertReport.PerformLayout()
        CType(Me.DataGridViewZoneAlertReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents Panel1 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents ButtonDownload As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents UserControlDateTimePicker1 As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents StatusStripAlertReport As System.Windows.Forms.StatusStrip
    Friend WithEvents ColumnVno As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnZoneName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnInZoneTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnOutZoneTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnZoneInStayTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnZoneOutStayTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 导出TXTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导出EXCELToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataGridViewZoneAlertReport As WindowsControlLibrary.MyControls.YDataGridView
End Class
