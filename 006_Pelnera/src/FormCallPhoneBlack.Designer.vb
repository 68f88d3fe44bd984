<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCallPhoneBlack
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCallPhoneBlack))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.YnButtonQuery = New WindowsControlLibrary.MyControls.YNButton()
        Me.YnButtonDelete = New WindowsControlLibrary.MyControls.YNButton()
        Me.YnButtonCreate = New WindowsControlLibrary.MyControls.YNButton()
        Me.TextBoxOprUser = New System.Windows.Forms.TextBox()
        Me.YLabelOprUser = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxReason = New System.Windows.Forms.TextBox()
        Me.LabelReason = New System.Windows.Forms.Label()
        Me.TextBoxPhone = New System.Windows.Forms.TextBox()
        Me.YLabelPhone = New WindowsControlLibrary.MyControls.YLabel()
        Me.YDataGridViewlist = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.导出EXCELToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.YTableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.YPanel1 = New WindowsControlLibrary.MyControls.YPanel()
        CType(Me.YDataGridViewlist, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.YTableLayoutPanel1.SuspendLayout()
        Me.YPanel1.SuspendLayout()
        Me.SuspendLayout()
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
        Me.YnButtonQuery.Location = New System.Drawing.Point(230, 53)
        Me.YnButtonQuery.Name = "YnButtonQuery"
        Me.YnButtonQuery.Size = New System.Drawing.Size(80, 30)
        Me.YnButtonQuery.TabIndex = 8
        Me.YnButtonQuery.Text = "查询"
        Me.YnButtonQuery.UseVisualStyleBackColor = False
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
        Me.YnButtonDelete.Location = New System.Drawing.Point(144, 53)
        Me.YnButtonDelete.Name = "YnButtonDelete"
        Me.YnButtonDelete.Size = New System.Drawing.Size(80, 30)
        Me.YnButtonDelete.TabIndex = 7
        Me.YnButtonDelete.Text = "删除"
        Me.YnButtonDelete.UseVisualStyleBackColor = False
        '
        'YnButtonCreate
        '
        Me.YnButtonCreate.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonCreate.BackgroundImage = CType(resources.GetObject("YnButtonCreate.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonCreate.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonCreate.FlatAppearance.BorderSize = 0
        Me.YnButtonCreate.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCreate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonCreate.ForeColor = System.Drawing.Color.Black
        Me.YnButtonCreate.Location = New System.Drawing.Point(58, 53)
        Me.YnButtonCreate.Name = "YnButtonCreate"
        Me.YnButtonCreate.Size = New System.Drawing.Size(80, 30)
        Me.YnButtonCreate.TabIndex = 6
        Me.YnButtonCreate.Text = "添加"
        Me.YnButtonCreate.UseVisualStyleBackColor = False
        '
        'TextBoxOprUser
        '
        Me.TextBoxOprUser.Location = New System.Drawing.Point(218, 11)
        Me.TextBoxOprUser.Name = "TextBoxOprUser"
        Me.TextBoxOprUser.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxOprUser.TabIndex = 5
        '
        'YLabelOprUser
        '
        Me.YLabelOprUser.AutoSize = True
        Me.YLabelOprUser.BackColor = System.Drawing.Color.Transparent
        Me.YLabelOprUser.Location = New System.Drawing.Point(168, 11)
        Me.YLabelOprUser.Name = "YLabelOprUser"
        Me.YLabelOprUser.Size = New System.Drawing.Size(47, 12)
        Me.YLabelOprUser.TabIndex = 4
        Me.YLabelOprUser.Text = "创建人:"
        '
        'TextBoxReason
        '
        Me.TextBoxReason.Location = New System.Drawing.Point(368, 11)
        Me.TextBoxReason.Multiline = True
        Me.TextBoxReason.Name = "TextBoxReason"
        Me.TextBoxReason.Size = New System.Drawing.Size(147, 70)
        Me.TextBoxReason.TabIndex = 3
        '
        'LabelReason
        '
        Me.LabelReason.AutoSize = True
        Me.LabelReason.Location = New System.Drawing.Point(327, 14)
        Me.LabelReason.Name = "LabelReason"
        Me.LabelReason.Size = New System.Drawing.Size(35, 12)
        Me.LabelReason.TabIndex = 2
        Me.LabelReason.Text = "原因:"
        '
        'TextBoxPhone
        '
        Me.TextBoxPhone.Location = New System.Drawing.Point(58, 11)
        Me.TextBoxPhone.Name = "TextBoxPhone"
        Me.TextBoxPhone.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxPhone.TabIndex = 1
        '
        'YLabelPhone
        '
        Me.YLabelPhone.AutoSize = True
        Me.YLabelPhone.BackColor = System.Drawing.Color.Transparent
        Me.YLabelPhone.Location = New System.Drawing.Point(8, 11)
        Me.YLabelPhone.Name = "YLabelPhone"
        Me.YLabelPhone.Size = New System.Drawing.Size(35, 12)
        Me.YLabelPhone.TabIndex = 0
        Me.YLabelPhone.Text = "电话:"
        '
        'YDataGridViewlist
        '
        Me.YDataGridViewlist.AllowUserToAddRows = False
        Me.YDataGridViewlist.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.YDataGridViewlist.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.YDataGridViewlist.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.YDataGridViewlist.ContextMenuStrip = Me.ContextMenuStrip1
        Me.YDataGridViewlist.EnableHeadersVisualStyles = False
        Me.YDataGridViewlist.Location = New System.Drawing.Point(3, 93)
        Me.YDataGridViewlist.Name = "YDataGridViewlist"
        Me.YDataGridViewlist.RowTemplate.Height = 23
        Me.YDataGridViewlist.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridViewlist.Size = New System.Drawing.Size(524, 348)
        Me.YDataGridViewlist.TabIndex = 0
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
        Me.导出EXCELToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.导出EXCELToolStripMenuItem.Text = "导出EXCEL"
        '
        'YTableLayoutPanel1
        '
        Me.YTableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.YTableLayoutPanel1.ColumnCount = 1
        Me.YTableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.YTableLayoutPanel1.Controls.Add(Me.YDataGridViewlist, 0, 1)
        Me.YTableLayoutPanel1.Controls.Add(Me.YPanel1, 0, 0)
        Me.YTableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YTableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.YTableLayoutPanel1.Name = "YTableLayoutPanel1"
        Me.YTableLayoutPanel1.RowCount = 2
        Me.YTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.YTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 360.0!))
        Me.YTableLayoutPanel1.Size = New System.Drawing.Size(530, 450)
        Me.YTableLayoutPanel1.TabIndex = 1
        '
        'YPanel1
        '
        Me.YPanel1.BackColor = System.Drawing.Color.Transparent
        Me.YPanel1.Controls.Add(Me.YnButtonQuery)
        Me.YPanel1.Controls.Add(Me.TextBoxOprUser)
        Me.YPanel1.Controls.Add(Me.YnButtonDelete)
        Me.YPanel1.Controls.Add(Me.YLabelPhone)
        Me.YPanel1.Controls.Add(Me.YnButtonCreate)
        Me.YPanel1.Controls.Add(Me.TextBoxPhone)
        Me.YPanel1.Controls.Add(Me.LabelReason)
        Me.YPanel1.Controls.Add(Me.YLabelOprUser)
        Me.YPanel1.Controls.Add(Me.TextBoxReason)
        Me.YPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YPanel1.Location = New System.Drawing.Point(3, 3)
        Me.YPanel1.Name = "YPanel1"
        Me.YPanel1.Size = New System.Drawing.Size(524, 84)
        Me.YPanel1.TabIndex = 1
        '
        'FormCallPhoneBlack
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(530, 450)
        Me.Controls.Add(Me.YTableLayoutPanel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormCallPhoneBlack"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "电话黑名单管理"
        CType(Me.YDataGridViewlist, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.YTableLayoutPanel1.ResumeLayout(False)
        Me.YPanel1.ResumeLayout(False)
        Me.YPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TextBoxReason As TextBox
    Friend WithEvents LabelReason As Label
    Friend WithEvents TextBoxPhone As TextBox
    Friend WithEvents YLabelPhone As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents YDataGridViewlist As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents YnButtonQuery As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YnButtonDelete As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YnButtonCreate As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents TextBoxOprUser As TextBox
    Friend WithEvents YLabelOprUser As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents 导出EXCELToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents YTableLayoutPanel1 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents YPanel1 As WindowsControlLibrary.MyControls.YPanel
End Class
