<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPassHere
    Inherits WindowsControlLibrary.MyControls.YWinForm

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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPassHere))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.UserControlDateTimePickerPassHere = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.ButtonPassHereOk = New WindowsControlLibrary.MyControls.YNButton()
        Me.DataGridViewPassHere = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ColVehicleNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnLastDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnLng = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnLat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.导出TXTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出EXCELToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabelPassHere = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.Panel1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.ButtonSelect = New WindowsControlLibrary.MyControls.YNButton()
        CType(Me.DataGridViewPassHere, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UserControlDateTimePickerPassHere
        '
        Me.UserControlDateTimePickerPassHere.EndTime = New Date(2014, 2, 11, 23, 59, 59, 0)
        Me.UserControlDateTimePickerPassHere.EndTimeString = "到2014年02月11日23时59分结束"
        Me.UserControlDateTimePickerPassHere.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDateTimePickerPassHere.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerPassHere.Name = "UserControlDateTimePickerPassHere"
        Me.UserControlDateTimePickerPassHere.ReportTotalString = "报表时间为：2014年02月11日，报表数据从2014年02月11日00时00分开始到2014年02月11日23时" & _
    "59分结束"
        Me.UserControlDateTimePickerPassHere.Size = New System.Drawing.Size(624, 40)
        Me.UserControlDateTimePickerPassHere.StartTime = New Date(2014, 2, 11, 0, 0, 1, 0)
        Me.UserControlDateTimePickerPassHere.StartTimeString = "从2014年02月11日00时00分开始"
        Me.UserControlDateTimePickerPassHere.TabIndex = 5
        '
        'ButtonPassHereOk
        '
        Me.ButtonPassHereOk.BackColor = System.Drawing.Color.Transparent
        Me.ButtonPassHereOk.BackgroundImage = CType(resources.GetObject("ButtonPassHereOk.BackgroundImage"), System.Drawing.Image)
        Me.ButtonPassHereOk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonPassHereOk.FlatAppearance.BorderSize = 0
        Me.ButtonPassHereOk.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonPassHereOk.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonPassHereOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonPassHereOk.ForeColor = System.Drawing.Color.Black
        Me.ButtonPassHereOk.Location = New System.Drawing.Point(630, 1)
        Me.ButtonPassHereOk.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonPassHereOk.Name = "ButtonPassHereOk"
        Me.ButtonPassHereOk.Size = New System.Drawing.Size(90, 30)
        Me.ButtonPassHereOk.TabIndex = 4
        Me.ButtonPassHereOk.Text = "确定"
        Me.ButtonPassHereOk.UseVisualStyleBackColor = False
        '
        'DataGridViewPassHere
        '
        Me.DataGridViewPassHere.AllowUserToAddRows = False
        Me.DataGridViewPassHere.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGridViewPassHere.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewPassHere.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewPassHere.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewPassHere.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColVehicleNo, Me.ColumnLastDate, Me.ColumnLng, Me.ColumnLat})
        Me.DataGridViewPassHere.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridViewPassHere.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewPassHere.EnableHeadersVisualStyles = False
        Me.DataGridViewPassHere.Location = New System.Drawing.Point(4, 42)
        Me.DataGridViewPassHere.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridViewPassHere.MultiSelect = False
        Me.DataGridViewPassHere.Name = "DataGridViewPassHere"
        Me.DataGridViewPassHere.RowTemplate.Height = 23
        Me.DataGridViewPassHere.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewPassHere.Size = New System.Drawing.Size(1060, 377)
        Me.DataGridViewPassHere.TabIndex = 0
        '
        'ColVehicleNo
        '
        Me.ColVehicleNo.HeaderText = "车牌号"
        Me.ColVehicleNo.Name = "ColVehicleNo"
        Me.ColVehicleNo.Width = 101
        '
        'ColumnLastDate
        '
        Me.ColumnLastDate.HeaderText = "最近时间"
        Me.ColumnLastDate.Name = "ColumnLastDate"
        '
        'ColumnLng
        '
        Me.ColumnLng.HeaderText = "经度"
        Me.ColumnLng.Name = "ColumnLng"
        '
        'ColumnLat
        '
        Me.ColumnLat.HeaderText = "纬度"
        Me.ColumnLat.Name = "ColumnLat"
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
        'StatusStrip1
        '
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelPassHere})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 423)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1068, 38)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabelPassHere
        '
        Me.ToolStripStatusLabelPassHere.Name = "ToolStripStatusLabelPassHere"
        Me.ToolStripStatusLabelPassHere.Size = New System.Drawing.Size(1048, 33)
        Me.ToolStripStatusLabelPassHere.Spring = True
        Me.ToolStripStatusLabelPassHere.Text = "状态"
        Me.ToolStripStatusLabelPassHere.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.DataGridViewPassHere, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.StatusStrip1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1068, 461)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonSelect)
        Me.Panel1.Controls.Add(Me.ButtonPassHereOk)
        Me.Panel1.Controls.Add(Me.UserControlDateTimePickerPassHere)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(4, 4)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1060, 30)
        Me.Panel1.TabIndex = 2
        '
        'ButtonSelect
        '
        Me.ButtonSelect.BackColor = System.Drawing.Color.Transparent
        Me.ButtonSelect.BackgroundImage = CType(resources.GetObject("ButtonSelect.BackgroundImage"), System.Drawing.Image)
        Me.ButtonSelect.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonSelect.FlatAppearance.BorderSize = 0
        Me.ButtonSelect.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSelect.ForeColor = System.Drawing.Color.Black
        Me.ButtonSelect.Location = New System.Drawing.Point(738, 1)
        Me.ButtonSelect.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonSelect.Name = "ButtonSelect"
        Me.ButtonSelect.Size = New System.Drawing.Size(90, 30)
        Me.ButtonSelect.TabIndex = 6
        Me.ButtonSelect.Text = "选择"
        Me.ButtonSelect.UseVisualStyleBackColor = False
        '
        'FrmPassHere
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1068, 461)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = Global.Pelnera.My.Resources.Resources.gpsico
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPassHere"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "路线查车"
        CType(Me.DataGridViewPassHere, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
