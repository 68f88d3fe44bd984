<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVehicleDenied
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVehicleDenied))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.YPanel1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.YnButtonDelete = New WindowsControlLibrary.MyControls.YNButton()
        Me.YLabelVehicleNo = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxDenyReason = New System.Windows.Forms.TextBox()
        Me.YnButtonModify = New WindowsControlLibrary.MyControls.YNButton()
        Me.YLabelDenyReason = New WindowsControlLibrary.MyControls.YLabel()
        Me.UserControlDateTimePicker1 = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.YnButtonAdd = New WindowsControlLibrary.MyControls.YNButton()
        Me.YnButtonQuery = New WindowsControlLibrary.MyControls.YNButton()
        Me.ComboBoxVehicleNo = New System.Windows.Forms.ComboBox()
        Me.YDataGridViewList = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.YTableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.导出EXCELToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.YPanel1.SuspendLayout()
        CType(Me.YDataGridViewList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.YTableLayoutPanel1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'YPanel1
        '
        Me.YPanel1.BackColor = System.Drawing.Color.Transparent
        Me.YPanel1.Controls.Add(Me.YnButtonDelete)
        Me.YPanel1.Controls.Add(Me.YLabelVehicleNo)
        Me.YPanel1.Controls.Add(Me.TextBoxDenyReason)
        Me.YPanel1.Controls.Add(Me.YnButtonModify)
        Me.YPanel1.Controls.Add(Me.YLabelDenyReason)
        Me.YPanel1.Controls.Add(Me.UserControlDateTimePicker1)
        Me.YPanel1.Controls.Add(Me.YnButtonAdd)
        Me.YPanel1.Controls.Add(Me.YnButtonQuery)
        Me.YPanel1.Controls.Add(Me.ComboBoxVehicleNo)
        Me.YPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YPanel1.Location = New System.Drawing.Point(3, 3)
        Me.YPanel1.Name = "YPanel1"
        Me.YPanel1.Size = New System.Drawing.Size(647, 124)
        Me.YPanel1.TabIndex = 0
        '
        'YnButtonDelete
        '
        Me.YnButtonDelete.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonDelete.BackgroundImage = CType(resources.GetObject("YnButtonDelete.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonDelete.FlatAppearance.BorderSize = 0
        Me.YnButtonDelete.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonDelete.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonDelete.ForeColor = System.Drawing.Color.Black
        Me.YnButtonDelete.Location = New System.Drawing.Point(332, 88)
        Me.YnButtonDelete.Name = "YnButtonDelete"
        Me.YnButtonDelete.Size = New System.Drawing.Size(80, 30)
        Me.YnButtonDelete.TabIndex = 8
        Me.YnButtonDelete.Text = "删除"
        Me.YnButtonDelete.UseVisualStyleBackColor = False
        '
        'YLabelVehicleNo
        '
        Me.YLabelVehicleNo.AutoSize = True
        Me.YLabelVehicleNo.BackColor = System.Drawing.Color.Transparent
        Me.YLabelVehicleNo.Location = New System.Drawing.Point(9, 9)
        Me.YLabelVehicleNo.Name = "YLabelVehicleNo"
        Me.YLabelVehicleNo.Size = New System.Drawing.Size(47, 12)
        Me.YLabelVehicleNo.TabIndex = 1
        Me.YLabelVehicleNo.Text = "车牌号:"
        '
        'TextBoxDenyReason
        '
        Me.TextBoxDenyReason.Location = New System.Drawing.Point(74, 38)
        Me.TextBoxDenyReason.Multiline = True
        Me.TextBoxDenyReason.Name = "TextBoxDenyReason"
        Me.TextBoxDenyReason.Size = New System.Drawing.Size(564, 44)
        Me.TextBoxDenyReason.TabIndex = 3
        '
        'YnButtonModify
        '
        Me.YnButtonModify.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonModify.BackgroundImage = CType(resources.GetObject("YnButtonModify.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonModify.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonModify.FlatAppearance.BorderSize = 0
        Me.YnButtonModify.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonModify.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonModify.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonModify.ForeColor = System.Drawing.Color.Black
        Me.YnButtonModify.Location = New System.Drawing.Point(246, 88)
        Me.YnButtonModify.Name = "YnButtonModify"
        Me.YnButtonModify.Size = New System.Drawing.Size(80, 30)
        Me.YnButtonModify.TabIndex = 7
        Me.YnButtonModify.Text = "修改"
        Me.YnButtonModify.UseVisualStyleBackColor = False
        '
        'YLabelDenyReason
        '
        Me.YLabelDenyReason.AutoSize = True
        Me.YLabelDenyReason.BackColor = System.Drawing.Color.Transparent
        Me.YLabelDenyReason.Location = New System.Drawing.Point(9, 38)
        Me.YLabelDenyReason.Name = "YLabelDenyReason"
        Me.YLabelDenyReason.Size = New System.Drawing.Size(59, 12)
        Me.YLabelDenyReason.TabIndex = 4
        Me.YLabelDenyReason.Text = "禁用原因:"
        '
        'UserControlDateTimePicker1
        '
        Me.UserControlDateTimePicker1.EndTime = New Date(2018, 6, 22, 23, 59, 59, 0)
        Me.UserControlDateTimePicker1.EndTimeString = "到2018年06月22日23时59分结束"
        Me.UserControlDateTimePicker1.Location = New System.Drawing.Point(187, 4)
        Me.UserControlDateTimePicker1.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePicker1.Name = "UserControlDateTimePicker1"
        Me.UserControlDateTimePicker1.ReportTotalString = "报表时间为：2018年06月22日，报表数据从2018年06月22日00时00分开始到2018年06月22日23时59分结束"
        Me.UserControlDateTimePicker1.Size = New System.Drawing.Size(453, 27)
        Me.UserControlDateTimePicker1.StartTime = New Date(2018, 6, 22, 0, 0, 1, 0)
        Me.UserControlDateTimePicker1.StartTimeString = "从2018年06月22日00时00分开始"
        Me.UserControlDateTimePicker1.TabIndex = 2
        '
        'YnButtonAdd
        '
        Me.YnButtonAdd.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonAdd.BackgroundImage = CType(resources.GetObject("YnButtonAdd.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonAdd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonAdd.FlatAppearance.BorderSize = 0
        Me.YnButtonAdd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonAdd.ForeColor = System.Drawing.Color.Black
        Me.YnButtonAdd.Location = New System.Drawing.Point(160, 88)
        Me.YnButtonAdd.Name = "YnButtonAdd"
        Me.YnButtonAdd.Size = New System.Drawing.Size(80, 30)
        Me.YnButtonAdd.TabIndex = 6
        Me.YnButtonAdd.Text = "添加"
        Me.YnButtonAdd.UseVisualStyleBackColor = False
        '
        'YnButtonQuery
        '
        Me.YnButtonQuery.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonQuery.BackgroundImage = CType(resources.GetObject("YnButtonQuery.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonQuery.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonQuery.FlatAppearance.BorderSize = 0
        Me.YnButtonQuery.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonQuery.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonQuery.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonQuery.ForeColor = System.Drawing.Color.Black
        Me.YnButtonQuery.Location = New System.Drawing.Point(74, 88)
        Me.YnButtonQuery.Name = "YnButtonQuery"
        Me.YnButtonQuery.Size = New System.Drawing.Size(80, 30)
        Me.YnButtonQuery.TabIndex = 5
        Me.YnButtonQuery.Text = "查询"
        Me.YnButtonQuery.UseVisualStyleBackColor = False
        '
        'ComboBoxVehicleNo
        '
        Me.ComboBoxVehicleNo.FormattingEnabled = True
        Me.ComboBoxVehicleNo.Location = New System.Drawing.Point(74, 6)
        Me.ComboBoxVehicleNo.Name = "ComboBoxVehicleNo"
        Me.ComboBoxVehicleNo.Size = New System.Drawing.Size(109, 20)
        Me.ComboBoxVehicleNo.TabIndex = 0
        '
        'YDataGridViewList
        '
        Me.YDataGridViewList.AllowUserToAddRows = False
        Me.YDataGridViewList.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.YDataGridViewList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.YDataGridViewList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.YDataGridViewList.ContextMenuStrip = Me.ContextMenuStrip1
        Me.YDataGridViewList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YDataGridViewList.EnableHeadersVisualStyles = False
        Me.YDataGridViewList.Location = New System.Drawing.Point(3, 133)
        Me.YDataGridViewList.Name = "YDataGridViewList"
        Me.YDataGridViewList.RowTemplate.Height = 23
        Me.YDataGridViewList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridViewList.Size = New System.Drawing.Size(647, 305)
        Me.YDataGridViewList.TabIndex = 0
        '
        'YTableLayoutPanel1
        '
        Me.YTableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.YTableLayoutPanel1.ColumnCount = 1
        Me.YTableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.YTableLayoutPanel1.Controls.Add(Me.YPanel1, 0, 0)
        Me.YTableLayoutPanel1.Controls.Add(Me.YDataGridViewList, 0, 1)
        Me.YTableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YTableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.YTableLayoutPanel1.Name = "YTableLayoutPanel1"
        Me.YTableLayoutPanel1.RowCount = 2
        Me.YTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.YTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.YTableLayoutPanel1.Size = New System.Drawing.Size(653, 441)
        Me.YTableLayoutPanel1.TabIndex = 1
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.导出EXCELToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(125, 26)
        '
        '导出EXCELToolStripMenuItem
        '
        Me.导出EXCELToolStripMenuItem.Name = "导出EXCELToolStripMenuItem"
        Me.导出EXCELToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.导出EXCELToolStripMenuItem.Text = "导出EXCEL"
        '
        'FormVehicleDenied
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(653, 441)
        Me.Controls.Add(Me.YTableLayoutPanel1)
        Me.MaximizeBox = False
        Me.Name = "FormVehicleDenied"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "车辆黑名单"
        Me.YPanel1.ResumeLayout(False)
        Me.YPanel1.PerformLayout()
        CType(Me.YDataGridViewList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.YTableLayoutPanel1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents YPanel1 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents YnButtonDelete As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YLabelVehicleNo As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents TextBoxDenyReason As System.Windows.Forms.TextBox
    Friend WithEvents YnButtonModify As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YLabelDenyReason As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents UserControlDateTimePicker1 As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents YnButtonAdd As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YnButtonQuery As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ComboBoxVehicleNo As System.Windows.Forms.ComboBox
    Friend WithEvents YDataGridViewList As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents YTableLayoutPanel1 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 导出EXCELToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
