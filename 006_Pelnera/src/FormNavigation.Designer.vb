<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormNavigation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormNavigation))
        Me.ButtonNaviStartPnt = New WindowsControlLibrary.MyControls.YNButton()
        Me.TextBoxSetStartPnt = New System.Windows.Forms.TextBox()
        Me.ButtonNaviEndPnt = New WindowsControlLibrary.MyControls.YNButton()
        Me.TextBoxSetEndPnt = New System.Windows.Forms.TextBox()
        Me.ButtonNaviView = New WindowsControlLibrary.MyControls.YNButton()
        Me.CheckBoxIsAvoidHighway = New System.Windows.Forms.CheckBox()
        Me.TextBoxResult = New System.Windows.Forms.TextBox()
        Me.ButtonNaviClear = New WindowsControlLibrary.MyControls.YNButton()
        Me.CheckBoxWalk = New System.Windows.Forms.CheckBox()
        Me.YGroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.YGroupBox2 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.YGroupBox1.SuspendLayout()
        Me.YGroupBox2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonNaviStartPnt
        '
        Me.ButtonNaviStartPnt.BackColor = System.Drawing.Color.Transparent
        Me.ButtonNaviStartPnt.BackgroundImage = CType(resources.GetObject("ButtonNaviStartPnt.BackgroundImage"), System.Drawing.Image)
        Me.ButtonNaviStartPnt.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonNaviStartPnt.FlatAppearance.BorderSize = 0
        Me.ButtonNaviStartPnt.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonNaviStartPnt.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonNaviStartPnt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonNaviStartPnt.ForeColor = System.Drawing.Color.Black
        Me.ButtonNaviStartPnt.Location = New System.Drawing.Point(14, 5)
        Me.ButtonNaviStartPnt.Name = "ButtonNaviStartPnt"
        Me.ButtonNaviStartPnt.Size = New System.Drawing.Size(68, 24)
        Me.ButtonNaviStartPnt.TabIndex = 0
        Me.ButtonNaviStartPnt.Text = "设置起点"
        Me.ButtonNaviStartPnt.UseVisualStyleBackColor = False
        '
        'TextBoxSetStartPnt
        '
        Me.TextBoxSetStartPnt.Location = New System.Drawing.Point(88, 5)
        Me.TextBoxSetStartPnt.Name = "TextBoxSetStartPnt"
        Me.TextBoxSetStartPnt.ReadOnly = True
        Me.TextBoxSetStartPnt.Size = New System.Drawing.Size(218, 21)
        Me.TextBoxSetStartPnt.TabIndex = 1
        '
        'ButtonNaviEndPnt
        '
        Me.ButtonNaviEndPnt.BackColor = System.Drawing.Color.Transparent
        Me.ButtonNaviEndPnt.BackgroundImage = CType(resources.GetObject("ButtonNaviEndPnt.BackgroundImage"), System.Drawing.Image)
        Me.ButtonNaviEndPnt.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonNaviEndPnt.FlatAppearance.BorderSize = 0
        Me.ButtonNaviEndPnt.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonNaviEndPnt.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonNaviEndPnt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonNaviEndPnt.ForeColor = System.Drawing.Color.Black
        Me.ButtonNaviEndPnt.Location = New System.Drawing.Point(14, 35)
        Me.ButtonNaviEndPnt.Name = "ButtonNaviEndPnt"
        Me.ButtonNaviEndPnt.Size = New System.Drawing.Size(68, 24)
        Me.ButtonNaviEndPnt.TabIndex = 2
        Me.ButtonNaviEndPnt.Text = "设置终点"
        Me.ButtonNaviEndPnt.UseVisualStyleBackColor = False
        '
        'TextBoxSetEndPnt
        '
        Me.TextBoxSetEndPnt.Location = New System.Drawing.Point(88, 35)
        Me.TextBoxSetEndPnt.Name = "TextBoxSetEndPnt"
        Me.TextBoxSetEndPnt.ReadOnly = True
        Me.TextBoxSetEndPnt.Size = New System.Drawing.Size(218, 21)
        Me.TextBoxSetEndPnt.TabIndex = 3
        '
        'ButtonNaviView
        '
        Me.ButtonNaviView.BackColor = System.Drawing.Color.Transparent
        Me.ButtonNaviView.BackgroundImage = CType(resources.GetObject("ButtonNaviView.BackgroundImage"), System.Drawing.Image)
        Me.ButtonNaviView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonNaviView.FlatAppearance.BorderSize = 0
        Me.ButtonNaviView.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonNaviView.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonNaviView.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonNaviView.ForeColor = System.Drawing.Color.Black
        Me.ButtonNaviView.Location = New System.Drawing.Point(148, 62)
        Me.ButtonNaviView.Name = "ButtonNaviView"
        Me.ButtonNaviView.Size = New System.Drawing.Size(68, 24)
        Me.ButtonNaviView.TabIndex = 4
        Me.ButtonNaviView.Text = "查看"
        Me.ButtonNaviView.UseVisualStyleBackColor = False
        '
        'CheckBoxIsAvoidHighway
        '
        Me.CheckBoxIsAvoidHighway.AutoSize = True
        Me.CheckBoxIsAvoidHighway.Location = New System.Drawing.Point(14, 65)
        Me.CheckBoxIsAvoidHighway.Name = "CheckBoxIsAvoidHighway"
        Me.CheckBoxIsAvoidHighway.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxIsAvoidHighway.TabIndex = 5
        Me.CheckBoxIsAvoidHighway.Text = "不走高速"
        '
        'TextBoxResult
        '
        Me.TextBoxResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxResult.Location = New System.Drawing.Point(0, 0)
        Me.TextBoxResult.Multiline = True
        Me.TextBoxResult.Name = "TextBoxResult"
        Me.TextBoxResult.ReadOnly = True
        Me.TextBoxResult.Size = New System.Drawing.Size(317, 467)
        Me.TextBoxResult.TabIndex = 6
        '
        'ButtonNaviClear
        '
        Me.ButtonNaviClear.BackColor = System.Drawing.Color.Transparent
        Me.ButtonNaviClear.BackgroundImage = CType(resources.GetObject("ButtonNaviClear.BackgroundImage"), System.Drawing.Image)
        Me.ButtonNaviClear.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonNaviClear.FlatAppearance.BorderSize = 0
        Me.ButtonNaviClear.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonNaviClear.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonNaviClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonNaviClear.ForeColor = System.Drawing.Color.Black
        Me.ButtonNaviClear.Location = New System.Drawing.Point(222, 62)
        Me.ButtonNaviClear.Name = "ButtonNaviClear"
        Me.ButtonNaviClear.Size = New System.Drawing.Size(68, 24)
        Me.ButtonNaviClear.TabIndex = 7
        Me.ButtonNaviClear.Text = "清除"
        Me.ButtonNaviClear.UseVisualStyleBackColor = False
        '
        'CheckBoxWalk
        '
        Me.CheckBoxWalk.AutoSize = True
        Me.CheckBoxWalk.Location = New System.Drawing.Point(94, 65)
        Me.CheckBoxWalk.Name = "CheckBoxWalk"
        Me.CheckBoxWalk.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxWalk.TabIndex = 8
        Me.CheckBoxWalk.Text = "步行"
        '
        'YGroupBox1
        '
        Me.YGroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox1.BackgroundImage = CType(resources.GetObject("YGroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.YGroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YGroupBox1.Controls.Add(Me.SplitContainer1)
        Me.YGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox1.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.YGroupBox1.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.YGroupBox1.Name = "YGroupBox1"
        Me.YGroupBox1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.YGroupBox1.Size = New System.Drawing.Size(317, 594)
        Me.YGroupBox1.TabIndex = 9
        Me.YGroupBox1.TabStop = False
        '
        'YGroupBox2
        '
        Me.YGroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YGroupBox2.Controls.Add(Me.ButtonNaviStartPnt)
        Me.YGroupBox2.Controls.Add(Me.TextBoxSetStartPnt)
        Me.YGroupBox2.Controls.Add(Me.ButtonNaviView)
        Me.YGroupBox2.Controls.Add(Me.CheckBoxWalk)
        Me.YGroupBox2.Controls.Add(Me.CheckBoxIsAvoidHighway)
        Me.YGroupBox2.Controls.Add(Me.TextBoxSetEndPnt)
        Me.YGroupBox2.Controls.Add(Me.ButtonNaviClear)
        Me.YGroupBox2.Controls.Add(Me.ButtonNaviEndPnt)
        Me.YGroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox2.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.YGroupBox2.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.YGroupBox2.Name = "YGroupBox2"
        Me.YGroupBox2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 2)
        Me.YGroupBox2.Size = New System.Drawing.Size(317, 102)
        Me.YGroupBox2.TabIndex = 9
        Me.YGroupBox2.TabStop = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 19)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.YGroupBox2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TextBoxResult)
        Me.SplitContainer1.Size = New System.Drawing.Size(317, 573)
        Me.SplitContainer1.SplitterDistance = 102
        Me.SplitContainer1.TabIndex = 9
        '
        'FormNavigation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(317, 594)
        Me.Controls.Add(Me.YGroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = Global.Pelnera.My.Resources.Resources.gpsico
        Me.Name = "FormNavigation"
        Me.TabText = "导航"
        Me.Text = "导航"
        Me.YGroupBox1.ResumeLayout(False)
        Me.YGroupBox2.ResumeLayout(False)
        Me.YGroupBox2.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
