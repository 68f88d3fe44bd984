<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPhoto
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPhoto))
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ListViewPhoto = New System.Windows.Forms.ListView()
        Me.ComboBoxCameraNo = New System.Windows.Forms.ComboBox()
        Me.LabelCameraNo = New WindowsControlLibrary.MyControls.YLabel()
        Me.ButtonShowLocal = New WindowsControlLibrary.MyControls.YNButton()
        Me.UserControlDateTimePickerPhoto = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.LabelProcess = New WindowsControlLibrary.MyControls.YLabel()
        Me.ButtonLook = New WindowsControlLibrary.MyControls.YNButton()
        Me.PictureBox = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStripPhoto = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.放大ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.缩小ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.打开图片目录ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.顺时针旋转ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.GroupPanel2 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.GroupPanel1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.GroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.PanelEx1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.YnButtonClearPhotos = New WindowsControlLibrary.MyControls.YNButton()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripPhoto.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupPanel2.SuspendLayout()
        Me.GroupPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList
        '
        Me.ImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList.ImageSize = New System.Drawing.Size(120, 90)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'ListViewPhoto
        '
        Me.ListViewPhoto.Alignment = System.Windows.Forms.ListViewAlignment.SnapToGrid
        Me.ListViewPhoto.AllowColumnReorder = True
        Me.ListViewPhoto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewPhoto.FullRowSelect = True
        Me.ListViewPhoto.GridLines = True
        Me.ListViewPhoto.Location = New System.Drawing.Point(0, 0)
        Me.ListViewPhoto.MultiSelect = False
        Me.ListViewPhoto.Name = "ListViewPhoto"
        Me.ListViewPhoto.Size = New System.Drawing.Size(474, 422)
        Me.ListViewPhoto.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewPhoto.TabIndex = 0
        Me.ListViewPhoto.UseCompatibleStateImageBehavior = False
        Me.ListViewPhoto.View = System.Windows.Forms.View.Details
        '
        'ComboBoxCameraNo
        '
        Me.ComboBoxCameraNo.FormattingEnabled = True
        Me.ComboBoxCameraNo.Location = New System.Drawing.Point(51, 47)
        Me.ComboBoxCameraNo.Name = "ComboBoxCameraNo"
        Me.ComboBoxCameraNo.Size = New System.Drawing.Size(96, 20)
        Me.ComboBoxCameraNo.TabIndex = 9
        '
        'LabelCameraNo
        '
        Me.LabelCameraNo.AutoSize = True
        Me.LabelCameraNo.BackColor = System.Drawing.Color.Transparent
        Me.LabelCameraNo.Location = New System.Drawing.Point(3, 50)
        Me.LabelCameraNo.Name = "LabelCameraNo"
        Me.LabelCameraNo.Size = New System.Drawing.Size(47, 12)
        Me.LabelCameraNo.TabIndex = 8
        Me.LabelCameraNo.Text = "摄像头:"
        '
        'ButtonShowLocal
        '
        Me.ButtonShowLocal.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonShowLocal.BackColor = System.Drawing.Color.Transparent
        Me.ButtonShowLocal.BackgroundImage = CType(resources.GetObject("ButtonShowLocal.BackgroundImage"), System.Drawing.Image)
        Me.ButtonShowLocal.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonShowLocal.FlatAppearance.BorderSize = 0
        Me.ButtonShowLocal.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonShowLocal.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonShowLocal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonShowLocal.ForeColor = System.Drawing.Color.Black
        Me.ButtonShowLocal.Location = New System.Drawing.Point(240, 47)
        Me.ButtonShowLocal.Name = "ButtonShowLocal"
        Me.ButtonShowLocal.Size = New System.Drawing.Size(94, 26)
        Me.ButtonShowLocal.TabIndex = 7
        Me.ButtonShowLocal.Text = "查看本地图片"
        Me.ButtonShowLocal.UseVisualStyleBackColor = False
        '
        'UserControlDateTimePickerPhoto
        '
        Me.UserControlDateTimePickerPhoto.EndTime = New Date(2016, 7, 19, 23, 59, 59, 0)
        Me.UserControlDateTimePickerPhoto.EndTimeString = "到2016年07月19日23时59分结束"
        Me.UserControlDateTimePickerPhoto.Location = New System.Drawing.Point(1, 15)
        Me.UserControlDateTimePickerPhoto.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerPhoto.Name = "UserControlDateTimePickerPhoto"
        Me.UserControlDateTimePickerPhoto.ReportTotalString = "报表时间为：2016年07月19日，报表数据从2016年07月19日00时00分开始到2016年07月19日23时59分结" &
    "束"
        Me.UserControlDateTimePickerPhoto.Size = New System.Drawing.Size(458, 32)
        Me.UserControlDateTimePickerPhoto.StartTime = New Date(2016, 7, 19, 0, 0, 1, 0)
        Me.UserControlDateTimePickerPhoto.StartTimeString = "从2016年07月19日00时00分开始"
        Me.UserControlDateTimePickerPhoto.TabIndex = 6
        '
        'LabelProcess
        '
        Me.LabelProcess.AutoSize = True
        Me.LabelProcess.BackColor = System.Drawing.Color.Transparent
        Me.LabelProcess.Location = New System.Drawing.Point(397, 50)
        Me.LabelProcess.Name = "LabelProcess"
        Me.LabelProcess.Size = New System.Drawing.Size(53, 12)
        Me.LabelProcess.TabIndex = 5
        Me.LabelProcess.Text = "下载状态"
        '
        'ButtonLook
        '
        Me.ButtonLook.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonLook.BackColor = System.Drawing.Color.Transparent
        Me.ButtonLook.BackgroundImage = CType(resources.GetObject("ButtonLook.BackgroundImage"), System.Drawing.Image)
        Me.ButtonLook.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonLook.FlatAppearance.BorderSize = 0
        Me.ButtonLook.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonLook.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonLook.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonLook.ForeColor = System.Drawing.Color.Black
        Me.ButtonLook.Location = New System.Drawing.Point(147, 47)
        Me.ButtonLook.Name = "ButtonLook"
        Me.ButtonLook.Size = New System.Drawing.Size(94, 26)
        Me.ButtonLook.TabIndex = 2
        Me.ButtonLook.Text = "下载历史图片"
        Me.ButtonLook.UseVisualStyleBackColor = False
        '
        'PictureBox
        '
        Me.PictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox.ContextMenuStrip = Me.ContextMenuStripPhoto
        Me.PictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox.Location = New System.Drawing.Point(0, 19)
        Me.PictureBox.Name = "PictureBox"
        Me.PictureBox.Size = New System.Drawing.Size(382, 496)
        Me.PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox.TabIndex = 0
        Me.PictureBox.TabStop = False
        Me.ToolTip.SetToolTip(Me.PictureBox, "右键菜单，可放大缩小")
        '
        'ContextMenuStripPhoto
        '
        Me.ContextMenuStripPhoto.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.放大ToolStripMenuItem, Me.缩小ToolStripMenuItem, Me.打开图片目录ToolStripMenuItem, Me.顺时针旋转ToolStripMenuItem})
        Me.ContextMenuStripPhoto.Name = "ContextMenuStrip1"
        Me.ContextMenuStripPhoto.Size = New System.Drawing.Size(165, 114)
        '
        '放大ToolStripMenuItem
        '
        Me.放大ToolStripMenuItem.Name = "放大ToolStripMenuItem"
        Me.放大ToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.放大ToolStripMenuItem.Text = "放大"
        '
        '缩小ToolStripMenuItem
        '
        Me.缩小ToolStripMenuItem.Name = "缩小ToolStripMenuItem"
        Me.缩小ToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.缩小ToolStripMenuItem.Text = "缩小"
        '
        '打开图片目录ToolStripMenuItem
        '
        Me.打开图片目录ToolStripMenuItem.Name = "打开图片目录ToolStripMenuItem"
        Me.打开图片目录ToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.打开图片目录ToolStripMenuItem.Text = "打开图片目录"
        '
        '顺时针旋转ToolStripMenuItem
        '
        Me.顺时针旋转ToolStripMenuItem.Name = "顺时针旋转ToolStripMenuItem"
        Me.顺时针旋转ToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.顺时针旋转ToolStripMenuItem.Text = "顺时针旋转"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 472.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupPanel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupPanel1, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 96.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(854, 519)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'GroupPanel2
        '
        Me.GroupPanel2.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel2.BackgroundImage = CType(resources.GetObject("GroupPanel2.BackgroundImage"), System.Drawing.Image)
        Me.GroupPanel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupPanel2.Controls.Add(Me.ListViewPhoto)
        Me.GroupPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupPanel2.ForeColor = System.Drawing.Color.Black
        Me.GroupPanel2.Location = New System.Drawing.Point(0, 2)
        Me.GroupPanel2.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.GroupPanel2.Name = "GroupPanel2"
        Me.GroupPanel2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.GroupPanel2.Size = New System.Drawing.Size(472, 421)
        Me.GroupPanel2.TabIndex = 10
        Me.GroupPanel2.TabStop = False
        Me.GroupPanel2.Text = "列表显示区"
        '
        'GroupPanel1
        '
        Me.GroupPanel1.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel1.BackgroundImage = CType(resources.GetObject("GroupPanel1.BackgroundImage"), System.Drawing.Image)
        Me.GroupPanel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupPanel1.Controls.Add(Me.PictureBox)
        Me.GroupPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupPanel1.ForeColor = System.Drawing.Color.Black
        Me.GroupPanel1.Location = New System.Drawing.Point(472, 2)
        Me.GroupPanel1.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.GroupPanel1.Name = "GroupPanel1"
        Me.GroupPanel1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.TableLayoutPanel1.SetRowSpan(Me.GroupPanel1, 2)
        Me.GroupPanel1.Size = New System.Drawing.Size(382, 517)
        Me.GroupPanel1.TabIndex = 10
        Me.GroupPanel1.TabStop = False
        Me.GroupPanel1.Text = "放大显示区"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBox1.Controls.Add(Me.YnButtonClearPhotos)
        Me.GroupBox1.Controls.Add(Me.ComboBoxCameraNo)
        Me.GroupBox1.Controls.Add(Me.UserControlDateTimePickerPhoto)
        Me.GroupBox1.Controls.Add(Me.LabelCameraNo)
        Me.GroupBox1.Controls.Add(Me.ButtonLook)
        Me.GroupBox1.Controls.Add(Me.ButtonShowLocal)
        Me.GroupBox1.Controls.Add(Me.LabelProcess)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(0, 425)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(472, 94)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "操作区域"
        '
        'PanelEx1
        '
        Me.PanelEx1.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx1.Controls.Add(Me.TableLayoutPanel1)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(854, 519)
        Me.PanelEx1.TabIndex = 2
        Me.PanelEx1.Text = "PanelEx1"
        '
        'YnButtonClearPhotos
        '
        Me.YnButtonClearPhotos.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonClearPhotos.BackgroundImage = CType(resources.GetObject("YnButtonClearPhotos.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonClearPhotos.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonClearPhotos.FlatAppearance.BorderSize = 0
        Me.YnButtonClearPhotos.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonClearPhotos.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonClearPhotos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonClearPhotos.ForeColor = System.Drawing.Color.Black
        Me.YnButtonClearPhotos.Location = New System.Drawing.Point(333, 47)
        Me.YnButtonClearPhotos.Name = "YnButtonClearPhotos"
        Me.YnButtonClearPhotos.Size = New System.Drawing.Size(60, 26)
        Me.YnButtonClearPhotos.TabIndex = 10
        Me.YnButtonClearPhotos.Text = "清空"
        Me.YnButtonClearPhotos.UseVisualStyleBackColor = False
        '
        'FrmPhoto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(854, 519)
        Me.Controls.Add(Me.PanelEx1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = My.Resources.Resources.gpsico
        Me.Name = "FrmPhoto"
        Me.ShowInTaskbar = False
        Me.TabText = "图片列表"
        Me.Text = "图片列表"
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripPhoto.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupPanel2.ResumeLayout(False)
        Me.GroupPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PanelEx1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
