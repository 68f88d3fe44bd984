<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAlertReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAlertReport))
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.UserControlDateTimePickerAlertReport = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.GroupBoxSelect = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RadioButtonZone = New System.Windows.Forms.RadioButton()
        Me.RadioButtonLnAlert = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPtAlert = New System.Windows.Forms.RadioButton()
        Me.ButtonDownLoad = New WindowsControlLibrary.MyControls.YNButton()
        Me.DataGridViewReport = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ContextMenuStripSave = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.ToolStripStatusLabelAlert = New WindowsControlLibrary.MyControls.YLabel()
        Me.PanelEx1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.GroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.GroupBoxSelect.SuspendLayout()
        CType(Me.DataGridViewReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripSave.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UserControlDateTimePickerAlertReport
        '
        Me.UserControlDateTimePickerAlertReport.EndTime = New Date(2014, 2, 11, 23, 59, 59, 0)
        Me.UserControlDateTimePickerAlertReport.EndTimeString = "到2014年02月11日23时59分结束"
        Me.UserControlDateTimePickerAlertReport.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDateTimePickerAlertReport.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerAlertReport.Name = "UserControlDateTimePickerAlertReport"
        Me.UserControlDateTimePickerAlertReport.ReportTotalString = "报表时间为：2014年02月11日，报表数据从2014年02月11日00时00分开始到2014年02月11日23时59分结束"
        Me.UserControlDateTimePickerAlertReport.Size = New System.Drawing.Size(613, 40)
        Me.UserControlDateTimePickerAlertReport.StartTime = New Date(2014, 2, 11, 0, 0, 1, 0)
        Me.UserControlDateTimePickerAlertReport.StartTimeString = "从2014年02月11日00时00分开始"
        Me.UserControlDateTimePickerAlertReport.TabIndex = 7
        '
        'GroupBoxSelect
        '
        Me.GroupBoxSelect.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxSelect.BackgroundImage = CType(resources.GetObject("GroupBoxSelect.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxSelect.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxSelect.Controls.Add(Me.RadioButtonZone)
        Me.GroupBoxSelect.Controls.Add(Me.RadioButtonLnAlert)
        Me.GroupBoxSelect.Controls.Add(Me.RadioButtonPtAlert)
        Me.GroupBoxSelect.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxSelect.Location = New System.Drawing.Point(721, 1)
        Me.GroupBoxSelect.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxSelect.Name = "GroupBoxSelect"
        Me.GroupBoxSelect.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxSelect.Size = New System.Drawing.Size(233, 42)
        Me.GroupBoxSelect.TabIndex = 5
        '
        'RadioButtonZone
        '
        Me.RadioButtonZone.AutoSize = True
        Me.RadioButtonZone.Location = New System.Drawing.Point(164, 10)
        Me.RadioButtonZone.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButtonZone.Name = "RadioButtonZone"
        Me.RadioButtonZone.Size = New System.Drawing.Size(58, 19)
        Me.RadioButtonZone.TabIndex = 2
        Me.RadioButtonZone.TabStop = True
        Me.RadioButtonZone.Text = "区域"
        Me.RadioButtonZone.UseVisualStyleBackColor = True
        '
        'RadioButtonLnAlert
        '
        Me.RadioButtonLnAlert.AutoSize = True
        Me.RadioButtonLnAlert.Location = New System.Drawing.Point(87, 10)
        Me.RadioButtonLnAlert.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButtonLnAlert.Name = "RadioButtonLnAlert"
        Me.RadioButtonLnAlert.Size = New System.Drawing.Size(58, 19)
        Me.RadioButtonLnAlert.TabIndex = 1
        Me.RadioButtonLnAlert.TabStop = True
        Me.RadioButtonLnAlert.Text = "线路"
        Me.RadioButtonLnAlert.UseVisualStyleBackColor = True
        '
        'RadioButtonPtAlert
        '
        Me.RadioButtonPtAlert.AutoSize = True
        Me.RadioButtonPtAlert.Checked = True
        Me.RadioButtonPtAlert.Location = New System.Drawing.Point(8, 10)
        Me.RadioButtonPtAlert.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButtonPtAlert.Name = "RadioButtonPtAlert"
        Me.RadioButtonPtAlert.Size = New System.Drawing.Size(43, 19)
        Me.RadioButtonPtAlert.TabIndex = 0
        Me.RadioButtonPtAlert.TabStop = True
        Me.RadioButtonPtAlert.Text = "点"
        Me.RadioButtonPtAlert.UseVisualStyleBackColor = True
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
        Me.ButtonDownLoad.Location = New System.Drawing.Point(619, 2)
        Me.ButtonDownLoad.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonDownLoad.Name = "ButtonDownLoad"
        Me.ButtonDownLoad.Size = New System.Drawing.Size(90, 30)
        Me.ButtonDownLoad.TabIndex = 4
        Me.ButtonDownLoad.Text = "下载数据"
        Me.ButtonDownLoad.UseVisualStyleBackColor = False
        '
        'DataGridViewReport
        '
        Me.DataGridViewReport.AllowUserToAddRows = False
        Me.DataGridViewReport.AllowUserToDeleteRows = False
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle10.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewReport.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridViewReport.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewReport.ContextMenuStrip = Me.ContextMenuStripSave
        Me.DataGridViewReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewReport.EnableHeadersVisualStyles = False
        Me.DataGridViewReport.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewReport.Location = New System.Drawing.Point(4, 44)
        Me.DataGridViewReport.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridViewReport.Name = "DataGridViewReport"
        Me.DataGridViewReport.ReadOnly = True
        Me.DataGridViewReport.RowTemplate.Height = 23
        Me.DataGridViewReport.Size = New System.Drawing.Size(1111, 374)
        Me.DataGridViewReport.TabIndex = 0
        '
        'ContextMenuStripSave
        '
        Me.ContextMenuStripSave.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.保存ToolStripMenuItem})
        Me.ContextMenuStripSave.Name = "ContextMenuStrip1"
        Me.ContextMenuStripSave.Size = New System.Drawing.Size(95, 26)
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(94, 22)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.DataGridViewReport, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ToolStripStatusLabelAlert, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelEx1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1119, 452)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'ToolStripStatusLabelAlert
        '
        Me.ToolStripStatusLabelAlert.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripStatusLabelAlert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripStatusLabelAlert.Location = New System.Drawing.Point(3, 422)
        Me.ToolStripStatusLabelAlert.Name = "ToolStripStatusLabelAlert"
        Me.ToolStripStatusLabelAlert.Size = New System.Drawing.Size(1113, 30)
        Me.ToolStripStatusLabelAlert.TabIndex = 1
        Me.ToolStripStatusLabelAlert.Text = "LabelX1"
        '
        'PanelEx1
        '
        Me.PanelEx1.Controls.Add(Me.GroupBox1)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(3, 3)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(1113, 34)
        Me.PanelEx1.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBox1.Controls.Add(Me.GroupBoxSelect)
        Me.GroupBox1.Controls.Add(Me.UserControlDateTimePickerAlertReport)
        Me.GroupBox1.Controls.Add(Me.ButtonDownLoad)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1113, 34)
        Me.GroupBox1.TabIndex = 2
        '
        'FormAlertReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1119, 452)
        Me.ContextMenuStrip = Me.ContextMenuStripSave
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = My.Resources.Resources.gpsico
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormAlertReport"
        Me.TabText = "报警数据"
        Me.Text = "报警数据"
        Me.GroupBoxSelect.ResumeLayout(False)
        Me.GroupBoxSelect.PerformLayout()
        CType(Me.DataGridViewReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripSave.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonDownLoad As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents GroupBoxSelect As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents UserControlDateTimePickerAlertReport As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents RadioButtonZone As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonLnAlert As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPtAlert As System.Windows.Forms.RadioButton
    Friend WithEvents ContextMenuStripSave As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataGridViewReport As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents TableLayoutPanel1 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents PanelEx1 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents GroupBox1 As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents ToolStripStatusLabelAlert As WindowsControlLibrary.MyControls.YLabel
End Class
