<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormShowAddr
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
        Me.ClassMarkerClickedBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DriverLabel1 = New WindowsControlLibrary.MyControls.YLabel()
        Me.AddrLabel2 = New WindowsControlLibrary.MyControls.YLabel()
        Me.VnoLabel2 = New WindowsControlLibrary.MyControls.YLabel()
        Me.GroupNameLabel2 = New WindowsControlLibrary.MyControls.YLabel()
        Me.MyRecDateDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.MyRecSpeedLabel1 = New WindowsControlLibrary.MyControls.YLabel()
        Me.ExtendInfoLabel1 = New WindowsControlLibrary.MyControls.YLabel()
        Me.IsPowerOnstrLabel1 = New WindowsControlLibrary.MyControls.YLabel()
        Me.MyRemoteHostIPLabel1 = New WindowsControlLibrary.MyControls.YLabel()
        Me.GroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RibbonPanel1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Dim AddrLabel As WindowsControlLibrary.MyControls.YLabel = New WindowsControlLibrary.MyControls.YLabel()
        Dim DriverLabel As WindowsControlLibrary.MyControls.YLabel = New WindowsControlLibrary.MyControls.YLabel()
        Dim GroupNameLabel As WindowsControlLibrary.MyControls.YLabel = New WindowsControlLibrary.MyControls.YLabel()
        Dim RecDateLabel As WindowsControlLibrary.MyControls.YLabel = New WindowsControlLibrary.MyControls.YLabel()
        Dim SpeedLabel As WindowsControlLibrary.MyControls.YLabel = New WindowsControlLibrary.MyControls.YLabel()
        Dim VnoLabel As WindowsControlLibrary.MyControls.YLabel = New WindowsControlLibrary.MyControls.YLabel()
        Dim ExtendInfoLabel As WindowsControlLibrary.MyControls.YLabel = New WindowsControlLibrary.MyControls.YLabel()
        CType(Me.ClassMarkerClickedBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.RibbonPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'AddrLabel
        '
        AddrLabel.AutoSize = True
        AddrLabel.BackColor = System.Drawing.Color.Transparent
        AddrLabel.Location = New System.Drawing.Point(7, 343)
        AddrLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        AddrLabel.Name = "AddrLabel"
        AddrLabel.Size = New System.Drawing.Size(45, 15)
        AddrLabel.TabIndex = 0
        AddrLabel.Text = "地址:"
        '
        'DriverLabel
        '
        DriverLabel.AutoSize = True
        DriverLabel.BackColor = System.Drawing.Color.Transparent
        DriverLabel.Location = New System.Drawing.Point(174, 21)
        DriverLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        DriverLabel.Name = "DriverLabel"
        DriverLabel.Size = New System.Drawing.Size(60, 15)
        DriverLabel.TabIndex = 2
        DriverLabel.Text = "驾驶员:"
        '
        'GroupNameLabel
        '
        GroupNameLabel.AutoSize = True
        GroupNameLabel.BackColor = System.Drawing.Color.Transparent
        GroupNameLabel.Location = New System.Drawing.Point(7, 58)
        GroupNameLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        GroupNameLabel.Name = "GroupNameLabel"
        GroupNameLabel.Size = New System.Drawing.Size(45, 15)
        GroupNameLabel.TabIndex = 4
        GroupNameLabel.Text = "组名:"
        '
        'RecDateLabel
        '
        RecDateLabel.AutoSize = True
        RecDateLabel.BackColor = System.Drawing.Color.Transparent
        RecDateLabel.Location = New System.Drawing.Point(7, 100)
        RecDateLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        RecDateLabel.Name = "RecDateLabel"
        RecDateLabel.Size = New System.Drawing.Size(45, 15)
        RecDateLabel.TabIndex = 6
        RecDateLabel.Text = "日期:"
        '
        'SpeedLabel
        '
        SpeedLabel.AutoSize = True
        SpeedLabel.BackColor = System.Drawing.Color.Transparent
        SpeedLabel.Location = New System.Drawing.Point(7, 146)
        SpeedLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        SpeedLabel.Name = "SpeedLabel"
        SpeedLabel.Size = New System.Drawing.Size(45, 15)
        SpeedLabel.TabIndex = 8
        SpeedLabel.Text = "车速:"
        '
        'VnoLabel
        '
        VnoLabel.AutoSize = True
        VnoLabel.BackColor = System.Drawing.Color.Transparent
        VnoLabel.Location = New System.Drawing.Point(7, 21)
        VnoLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        VnoLabel.Name = "VnoLabel"
        VnoLabel.Size = New System.Drawing.Size(60, 15)
        VnoLabel.TabIndex = 10
        VnoLabel.Text = "车牌号:"
        '
        'ExtendInfoLabel
        '
        ExtendInfoLabel.AutoSize = True
        ExtendInfoLabel.BackColor = System.Drawing.Color.Transparent
        ExtendInfoLabel.Location = New System.Drawing.Point(7, 187)
        ExtendInfoLabel.Name = "ExtendInfoLabel"
        ExtendInfoLabel.Size = New System.Drawing.Size(82, 15)
        ExtendInfoLabel.TabIndex = 16
        ExtendInfoLabel.Text = "扩展信息："
        '
        'ClassMarkerClickedBindingSource
        '
        Me.ClassMarkerClickedBindingSource.DataSource = GetType(WindowsControlLibrary.ClassMonitor)
        '
        'DriverLabel1
        '
        Me.DriverLabel1.BackColor = System.Drawing.Color.Transparent
        Me.DriverLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassMarkerClickedBindingSource, "driverWorkInfo", True))
        Me.DriverLabel1.Location = New System.Drawing.Point(242, 21)
        Me.DriverLabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DriverLabel1.Name = "DriverLabel1"
        Me.DriverLabel1.Size = New System.Drawing.Size(121, 15)
        Me.DriverLabel1.TabIndex = 3
        Me.DriverLabel1.Text = "Label1"
        '
        'AddrLabel2
        '
        Me.AddrLabel2.BackColor = System.Drawing.Color.Transparent
        Me.AddrLabel2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassMarkerClickedBindingSource, "Addr", True))
        Me.AddrLabel2.Location = New System.Drawing.Point(59, 343)
        Me.AddrLabel2.Name = "AddrLabel2"
        Me.AddrLabel2.Size = New System.Drawing.Size(302, 93)
        Me.AddrLabel2.TabIndex = 12
        Me.AddrLabel2.Text = "Label1"
        '
        'VnoLabel2
        '
        Me.VnoLabel2.BackColor = System.Drawing.Color.Transparent
        Me.VnoLabel2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassMarkerClickedBindingSource, "Vno", True))
        Me.VnoLabel2.Location = New System.Drawing.Point(74, 21)
        Me.VnoLabel2.Name = "VnoLabel2"
        Me.VnoLabel2.Size = New System.Drawing.Size(96, 23)
        Me.VnoLabel2.TabIndex = 13
        Me.VnoLabel2.Text = "Label1"
        '
        'GroupNameLabel2
        '
        Me.GroupNameLabel2.BackColor = System.Drawing.Color.Transparent
        Me.GroupNameLabel2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassMarkerClickedBindingSource, "GroupName", True))
        Me.GroupNameLabel2.Location = New System.Drawing.Point(74, 58)
        Me.GroupNameLabel2.Name = "GroupNameLabel2"
        Me.GroupNameLabel2.Size = New System.Drawing.Size(203, 23)
        Me.GroupNameLabel2.TabIndex = 14
        Me.GroupNameLabel2.Text = "Label1"
        '
        'MyRecDateDateTimePicker
        '
        Me.MyRecDateDateTimePicker.CustomFormat = "yyyy年MM月dd日HH时mm分ss秒"
        Me.MyRecDateDateTimePicker.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.ClassMarkerClickedBindingSource, "MyRecDate", True))
        Me.MyRecDateDateTimePicker.Enabled = False
        Me.MyRecDateDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.MyRecDateDateTimePicker.Location = New System.Drawing.Point(77, 93)
        Me.MyRecDateDateTimePicker.Name = "MyRecDateDateTimePicker"
        Me.MyRecDateDateTimePicker.Size = New System.Drawing.Size(252, 25)
        Me.MyRecDateDateTimePicker.TabIndex = 15
        '
        'MyRecSpeedLabel1
        '
        Me.MyRecSpeedLabel1.BackColor = System.Drawing.Color.Transparent
        Me.MyRecSpeedLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassMarkerClickedBindingSource, "MyRecSpeed", True))
        Me.MyRecSpeedLabel1.Location = New System.Drawing.Point(74, 146)
        Me.MyRecSpeedLabel1.Name = "MyRecSpeedLabel1"
        Me.MyRecSpeedLabel1.Size = New System.Drawing.Size(88, 23)
        Me.MyRecSpeedLabel1.TabIndex = 16
        Me.MyRecSpeedLabel1.Text = "Label1"
        '
        'ExtendInfoLabel1
        '
        Me.ExtendInfoLabel1.BackColor = System.Drawing.Color.Transparent
        Me.ExtendInfoLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassMarkerClickedBindingSource, "ExtendInfo", True))
        Me.ExtendInfoLabel1.Location = New System.Drawing.Point(88, 187)
        Me.ExtendInfoLabel1.Name = "ExtendInfoLabel1"
        Me.ExtendInfoLabel1.Size = New System.Drawing.Size(273, 156)
        Me.ExtendInfoLabel1.TabIndex = 17
        Me.ExtendInfoLabel1.Text = "Label1"
        '
        'IsPowerOnstrLabel1
        '
        Me.IsPowerOnstrLabel1.BackColor = System.Drawing.Color.Transparent
        Me.IsPowerOnstrLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassMarkerClickedBindingSource, "IsPowerOnstr", True))
        Me.IsPowerOnstrLabel1.Location = New System.Drawing.Point(174, 146)
        Me.IsPowerOnstrLabel1.Name = "IsPowerOnstrLabel1"
        Me.IsPowerOnstrLabel1.Size = New System.Drawing.Size(100, 23)
        Me.IsPowerOnstrLabel1.TabIndex = 18
        Me.IsPowerOnstrLabel1.Text = "Label1"
        '
        'MyRemoteHostIPLabel1
        '
        Me.MyRemoteHostIPLabel1.BackColor = System.Drawing.Color.Transparent
        Me.MyRemoteHostIPLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassMarkerClickedBindingSource, "MyRemoteHostIP", True))
        Me.MyRemoteHostIPLabel1.Location = New System.Drawing.Point(267, 146)
        Me.MyRemoteHostIPLabel1.Name = "MyRemoteHostIPLabel1"
        Me.MyRemoteHostIPLabel1.Size = New System.Drawing.Size(97, 23)
        Me.MyRemoteHostIPLabel1.TabIndex = 19
        Me.MyRemoteHostIPLabel1.Text = "Label1"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(VnoLabel)
        Me.GroupBox1.Controls.Add(Me.MyRemoteHostIPLabel1)
        Me.GroupBox1.Controls.Add(SpeedLabel)
        Me.GroupBox1.Controls.Add(Me.IsPowerOnstrLabel1)
        Me.GroupBox1.Controls.Add(RecDateLabel)
        Me.GroupBox1.Controls.Add(ExtendInfoLabel)
        Me.GroupBox1.Controls.Add(GroupNameLabel)
        Me.GroupBox1.Controls.Add(Me.ExtendInfoLabel1)
        Me.GroupBox1.Controls.Add(Me.DriverLabel1)
        Me.GroupBox1.Controls.Add(Me.MyRecSpeedLabel1)
        Me.GroupBox1.Controls.Add(DriverLabel)
        Me.GroupBox1.Controls.Add(Me.MyRecDateDateTimePicker)
        Me.GroupBox1.Controls.Add(AddrLabel)
        Me.GroupBox1.Controls.Add(Me.GroupNameLabel2)
        Me.GroupBox1.Controls.Add(Me.AddrLabel2)
        Me.GroupBox1.Controls.Add(Me.VnoLabel2)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(3, 0)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(367, 436)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        '
        'RibbonPanel1
        '
        Me.RibbonPanel1.BackColor = System.Drawing.Color.Transparent
        Me.RibbonPanel1.Controls.Add(Me.GroupBox1)
        Me.RibbonPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RibbonPanel1.Location = New System.Drawing.Point(0, 0)
        Me.RibbonPanel1.Name = "RibbonPanel1"
        Me.RibbonPanel1.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.RibbonPanel1.Size = New System.Drawing.Size(373, 439)
        Me.RibbonPanel1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(177, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 15)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "电话："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassMarkerClickedBindingSource, "MySendInfoSeq", True))
        Me.Label2.Location = New System.Drawing.Point(236, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 15)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Label2"
        '
        'FormShowAddr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(373, 439)
        Me.Controls.Add(Me.RibbonPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormShowAddr"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "详细信息"
        CType(Me.ClassMarkerClickedBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.RibbonPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
