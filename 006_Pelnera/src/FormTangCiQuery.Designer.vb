<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTangCiQuery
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTangCiQuery))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TableLayoutPanelMain = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.GroupBoxTangCiNum = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.DataGridViewSql = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ContextMenuStripMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBoxTangCiDetails = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.DataGridViewDetails = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.PanelTop = New WindowsControlLibrary.MyControls.YPanel()
        Me.ButtonDownLoadDetails = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonDownLoadTangCi = New WindowsControlLibrary.MyControls.YNButton()
        Me.UserControlDateTimePickerTangCi = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.GroupBoxTangCiNum.SuspendLayout()
        CType(Me.DataGridViewSql, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripMain.SuspendLayout()
        Me.GroupBoxTangCiDetails.SuspendLayout()
        CType(Me.DataGridViewDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanelMain
        '
        Me.TableLayoutPanelMain.ColumnCount = 2
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.34965!))
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.65035!))
        Me.TableLayoutPanelMain.Controls.Add(Me.GroupBoxTangCiNum, 0, 1)
        Me.TableLayoutPanelMain.Controls.Add(Me.GroupBoxTangCiDetails, 1, 1)
        Me.TableLayoutPanelMain.Controls.Add(Me.PanelTop, 0, 0)
        Me.TableLayoutPanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelMain.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 2
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(1144, 636)
        Me.TableLayoutPanelMain.TabIndex = 0
        '
        'GroupBoxTangCiNum
        '
        Me.GroupBoxTangCiNum.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxTangCiNum.BackgroundImage = CType(resources.GetObject("GroupBoxTangCiNum.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxTangCiNum.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxTangCiNum.Controls.Add(Me.DataGridViewSql)
        Me.GroupBoxTangCiNum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxTangCiNum.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxTangCiNum.Location = New System.Drawing.Point(4, 44)
        Me.GroupBoxTangCiNum.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxTangCiNum.Name = "GroupBoxTangCiNum"
        Me.GroupBoxTangCiNum.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxTangCiNum.Size = New System.Drawing.Size(568, 588)
        Me.GroupBoxTangCiNum.TabIndex = 0
        Me.GroupBoxTangCiNum.Text = "趟次统计信息"
        '
        'DataGridViewSql
        '
        Me.DataGridViewSql.AllowUserToAddRows = False
        Me.DataGridViewSql.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewSql.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewSql.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewSql.ContextMenuStrip = Me.ContextMenuStripMain
        Me.DataGridViewSql.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewSql.EnableHeadersVisualStyles = False
        Me.DataGridViewSql.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewSql.Location = New System.Drawing.Point(4, 4)
        Me.DataGridViewSql.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridViewSql.Name = "DataGridViewSql"
        Me.DataGridViewSql.RowTemplate.Height = 23
        Me.DataGridViewSql.Size = New System.Drawing.Size(560, 580)
        Me.DataGridViewSql.TabIndex = 0
        '
        'ContextMenuStripMain
        '
        Me.ContextMenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.保存ToolStripMenuItem})
        Me.ContextMenuStripMain.Name = "ContextMenuStripMain"
        Me.ContextMenuStripMain.Size = New System.Drawing.Size(95, 26)
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(94, 22)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        'GroupBoxTangCiDetails
        '
        Me.GroupBoxTangCiDetails.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxTangCiDetails.BackgroundImage = CType(resources.GetObject("GroupBoxTangCiDetails.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxTangCiDetails.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxTangCiDetails.Controls.Add(Me.DataGridViewDetails)
        Me.GroupBoxTangCiDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxTangCiDetails.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxTangCiDetails.Location = New System.Drawing.Point(580, 44)
        Me.GroupBoxTangCiDetails.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxTangCiDetails.Name = "GroupBoxTangCiDetails"
        Me.GroupBoxTangCiDetails.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxTangCiDetails.Size = New System.Drawing.Size(560, 588)
        Me.GroupBoxTangCiDetails.TabIndex = 1
        Me.GroupBoxTangCiDetails.Text = "趟次详细信息"
        '
        'DataGridViewDetails
        '
        Me.DataGridViewDetails.AllowUserToAddRows = False
        Me.DataGridViewDetails.AllowUserToDeleteRows = False
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewDetails.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewDetails.ContextMenuStrip = Me.ContextMenuStripMain
        Me.DataGridViewDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewDetails.EnableHeadersVisualStyles = False
        Me.DataGridViewDetails.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewDetails.Location = New System.Drawing.Point(4, 4)
        Me.DataGridViewDetails.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridViewDetails.Name = "DataGridViewDetails"
        Me.DataGridViewDetails.RowTemplate.Height = 23
        Me.DataGridViewDetails.Size = New System.Drawing.Size(552, 580)
        Me.DataGridViewDetails.TabIndex = 0
        '
        'PanelTop
        '
        Me.TableLayoutPanelMain.SetColumnSpan(Me.PanelTop, 2)
        Me.PanelTop.Controls.Add(Me.ButtonDownLoadDetails)
        Me.PanelTop.Controls.Add(Me.ButtonDownLoadTangCi)
        Me.PanelTop.Controls.Add(Me.UserControlDateTimePickerTangCi)
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTop.Location = New System.Drawing.Point(4, 4)
        Me.PanelTop.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(1136, 32)
        Me.PanelTop.TabIndex = 2
        '
        'ButtonDownLoadDetails
        '
        Me.ButtonDownLoadDetails.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDownLoadDetails.BackColor = System.Drawing.Color.Transparent
        Me.ButtonDownLoadDetails.BackgroundImage = CType(resources.GetObject("ButtonDownLoadDetails.BackgroundImage"), System.Drawing.Image)
        Me.ButtonDownLoadDetails.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonDownLoadDetails.FlatAppearance.BorderSize = 0
        Me.ButtonDownLoadDetails.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonDownLoadDetails.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonDownLoadDetails.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDownLoadDetails.ForeColor = System.Drawing.Color.Black
        Me.ButtonDownLoadDetails.Location = New System.Drawing.Point(722, 1)
        Me.ButtonDownLoadDetails.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonDownLoadDetails.Name = "ButtonDownLoadDetails"
        Me.ButtonDownLoadDetails.Size = New System.Drawing.Size(90, 30)
        Me.ButtonDownLoadDetails.TabIndex = 8
        Me.ButtonDownLoadDetails.Text = "详细信息"
        Me.ButtonDownLoadDetails.UseVisualStyleBackColor = False
        '
        'ButtonDownLoadTangCi
        '
        Me.ButtonDownLoadTangCi.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDownLoadTangCi.BackColor = System.Drawing.Color.Transparent
        Me.ButtonDownLoadTangCi.BackgroundImage = CType(resources.GetObject("ButtonDownLoadTangCi.BackgroundImage"), System.Drawing.Image)
        Me.ButtonDownLoadTangCi.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonDownLoadTangCi.FlatAppearance.BorderSize = 0
        Me.ButtonDownLoadTangCi.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonDownLoadTangCi.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonDownLoadTangCi.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDownLoadTangCi.ForeColor = System.Drawing.Color.Black
        Me.ButtonDownLoadTangCi.Location = New System.Drawing.Point(614, 0)
        Me.ButtonDownLoadTangCi.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonDownLoadTangCi.Name = "ButtonDownLoadTangCi"
        Me.ButtonDownLoadTangCi.Size = New System.Drawing.Size(90, 30)
        Me.ButtonDownLoadTangCi.TabIndex = 7
        Me.ButtonDownLoadTangCi.Text = "下载"
        Me.ButtonDownLoadTangCi.UseVisualStyleBackColor = False
        '
        'UserControlDateTimePickerTangCi
        '
        Me.UserControlDateTimePickerTangCi.EndTime = New Date(2014, 2, 11, 23, 59, 59, 0)
        Me.UserControlDateTimePickerTangCi.EndTimeString = "到2014年02月11日23时59分结束"
        Me.UserControlDateTimePickerTangCi.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDateTimePickerTangCi.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerTangCi.Name = "UserControlDateTimePickerTangCi"
        Me.UserControlDateTimePickerTangCi.ReportTotalString = "报表时间为：2014年02月11日，报表数据从2014年02月11日00时00分开始到2014年02月11日23时" & _
            "59分结束"
        Me.UserControlDateTimePickerTangCi.Size = New System.Drawing.Size(611, 40)
        Me.UserControlDateTimePickerTangCi.StartTime = New Date(2014, 2, 11, 0, 0, 1, 0)
        Me.UserControlDateTimePickerTangCi.StartTimeString = "从2014年02月11日00时00分开始"
        Me.UserControlDateTimePickerTangCi.TabIndex = 6
        '
        'FormTangCiQuery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1144, 636)
        Me.Controls.Add(Me.TableLayoutPanelMain)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = My.Resources.Resources.gpsico
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormTangCiQuery"
        Me.TabText = "趟次查询"
        Me.Text = "趟次查询"
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.GroupBoxTangCiNum.ResumeLayout(False)
        CType(Me.DataGridViewSql, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripMain.ResumeLayout(False)
        Me.GroupBoxTangCiDetails.ResumeLayout(False)
        CType(Me.DataGridViewDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanelMain As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents GroupBoxTangCiNum As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents GroupBoxTangCiDetails As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents PanelTop As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents UserControlDateTimePickerTangCi As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents ButtonDownLoadTangCi As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents DataGridViewSql As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents DataGridViewDetails As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents ButtonDownLoadDetails As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ContextMenuStripMain As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
