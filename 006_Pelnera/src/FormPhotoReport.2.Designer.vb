<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPhotoReport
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPhotoReport))
        Me.DataGridViewPhotoReport = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ColumnVno = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnCount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SplitContainer1 = New WindowsControlLibrary.MyControls.YSplitContainer()
        Me.UserControlDateTimePicker1 = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.ButtonTakePhoto = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonRefresh = New WindowsControlLibrary.MyControls.YNButton()
        CType(Me.DataGridViewPhotoReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridViewPhotoReport
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewPhotoReport.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewPhotoReport.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewPhotoReport.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnVno, Me.ColumnCount})
        Me.DataGridViewPhotoReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewPhotoReport.EnableHeadersVisualStyles = False
        Me.DataGridViewPhotoReport.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewPhotoReport.Location = New System.Drawing.Point(0, 0)
        Me.DataGridViewPhotoReport.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridViewPhotoReport.Name = "DataGridViewPhotoReport"
        Me.DataGridViewPhotoReport.ReadOnly = True
        Me.DataGridViewPhotoReport.RowTemplate.Height = 23
        Me.DataGridViewPhotoReport.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewPhotoReport.Size = New System.Drawing.Size(619, 497)
        Me.DataGridViewPhotoReport.TabIndex = 0
        '
        'ColumnVno
        '
        Me.ColumnVno.HeaderText = "车牌号"
        Me.ColumnVno.Name = "ColumnVno"
        Me.ColumnVno.ReadOnly = True
        '
        'ColumnCount
        '
        Me.ColumnCount.HeaderText = "数量"
        Me.ColumnCount.Name = "ColumnCount"
        Me.ColumnCount.ReadOnly = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DataGridViewPhotoReport)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.UserControlDateTimePicker1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ButtonTakePhoto)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ButtonRefresh)
        Me.SplitContainer1.Panel2MinSize = 50
        Me.SplitContainer1.Size = New System.Drawing.Size(619, 636)
        Me.SplitContainer1.SplitterDistance = 497
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 1
        '
        'UserControlDateTimePicker1
        '
        Me.UserControlDateTimePicker1.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserControlDateTimePicker1.EndTime = New Date(2014, 6, 21, 23, 59, 59, 0)
        Me.UserControlDateTimePicker1.EndTimeString = "到2014年06月21日23时59分结束"
        Me.UserControlDateTimePicker1.Location = New System.Drawing.Point(0, 0)
        Me.UserControlDateTimePicker1.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePicker1.Name = "UserControlDateTimePicker1"
        Me.UserControlDateTimePicker1.ReportTotalString = "报表时间为：2014年06月21日，报表数据从2014年06月21日00时00分开始到2014年06月21日23时59" &
    "分结束"
        Me.UserControlDateTimePicker1.Size = New System.Drawing.Size(619, 34)
        Me.UserControlDateTimePicker1.StartTime = New Date(2014, 6, 21, 0, 0, 1, 0)
        Me.UserControlDateTimePicker1.StartTimeString = "从2014年06月21日00时00分开始"
        Me.UserControlDateTimePicker1.TabIndex = 2
        '
        'ButtonTakePhoto
        '
        Me.ButtonTakePhoto.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonTakePhoto.BackColor = System.Drawing.Color.Transparent
        Me.ButtonTakePhoto.BackgroundImage = CType(resources.GetObject("ButtonTakePhoto.BackgroundImage"), System.Drawing.Image)
        Me.ButtonTakePhoto.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonTakePhoto.FlatAppearance.BorderSize = 0
        Me.ButtonTakePhoto.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonTakePhoto.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonTakePhoto.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonTakePhoto.ForeColor = System.Drawing.Color.Black
        Me.ButtonTakePhoto.Location = New System.Drawing.Point(120, 39)
        Me.ButtonTakePhoto.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonTakePhoto.Name = "ButtonTakePhoto"
        Me.ButtonTakePhoto.Size = New System.Drawing.Size(90, 30)
        Me.ButtonTakePhoto.TabIndex = 1
        Me.ButtonTakePhoto.Text = "拍照"
        Me.ButtonTakePhoto.UseVisualStyleBackColor = False
        '
        'ButtonRefresh
        '
        Me.ButtonRefresh.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonRefresh.BackColor = System.Drawing.Color.Transparent
        Me.ButtonRefresh.BackgroundImage = CType(resources.GetObject("ButtonRefresh.BackgroundImage"), System.Drawing.Image)
        Me.ButtonRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonRefresh.FlatAppearance.BorderSize = 0
        Me.ButtonRefresh.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonRefresh.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRefresh.ForeColor = System.Drawing.Color.Black
        Me.ButtonRefresh.Location = New System.Drawing.Point(292, 39)
        Me.ButtonRefresh.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonRefresh.Name = "ButtonRefresh"
        Me.ButtonRefresh.Size = New System.Drawing.Size(90, 30)
        Me.ButtonRefresh.TabIndex = 0
        Me.ButtonRefresh.Text = "查询"
        Me.ButtonRefresh.UseVisualStyleBackColor = False
        '
        'FormPhotoReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(619, 636)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormPhotoReport"
        Me.TabText = "拍照统计"
        Me.Text = "拍照统计"
        CType(Me.DataGridViewPhotoReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
