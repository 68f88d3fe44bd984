<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGroupManager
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
        Dim AddrLabel As WindowsControlLibrary.MyControls.YLabel
        Dim BelongsToLabel As WindowsControlLibrary.MyControls.YLabel
        Dim GroupIDLabel As WindowsControlLibrary.MyControls.YLabel
        Dim GroupNameLabel As WindowsControlLibrary.MyControls.YLabel
        Dim ManagerLabel As WindowsControlLibrary.MyControls.YLabel
        Dim PhoneLabel As WindowsControlLibrary.MyControls.YLabel
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGroupManager))
        Me.SplitContainer1 = New WindowsControlLibrary.MyControls.YSplitContainer()
        Me.GroupBoxMain = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.TreeViewGroupList = New System.Windows.Forms.TreeView()
        Me.YGroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ButtonAdd = New WindowsControlLibrary.MyControls.YNButton()
        Me.AddrTextBox = New System.Windows.Forms.TextBox()
        Me.ClassGroupBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ButtonModify = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonDelete = New WindowsControlLibrary.MyControls.YNButton()
        Me.BelongsToTextBox = New System.Windows.Forms.TextBox()
        Me.PhoneTextBox = New System.Windows.Forms.TextBox()
        Me.GroupIDTextBox = New System.Windows.Forms.TextBox()
        Me.ManagerTextBox = New System.Windows.Forms.TextBox()
        Me.GroupNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBoxIsShare = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        AddrLabel = New WindowsControlLibrary.MyControls.YLabel()
        BelongsToLabel = New WindowsControlLibrary.MyControls.YLabel()
        GroupIDLabel = New WindowsControlLibrary.MyControls.YLabel()
        GroupNameLabel = New WindowsControlLibrary.MyControls.YLabel()
        ManagerLabel = New WindowsControlLibrary.MyControls.YLabel()
        PhoneLabel = New WindowsControlLibrary.MyControls.YLabel()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBoxMain.SuspendLayout()
        Me.YGroupBox1.SuspendLayout()
        CType(Me.ClassGroupBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AddrLabel
        '
        AddrLabel.AutoSize = True
        AddrLabel.BackColor = System.Drawing.Color.Transparent
        AddrLabel.Location = New System.Drawing.Point(17, 143)
        AddrLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        AddrLabel.Name = "AddrLabel"
        AddrLabel.Size = New System.Drawing.Size(45, 15)
        AddrLabel.TabIndex = 13
        AddrLabel.Text = "地址:"
        '
        'BelongsToLabel
        '
        BelongsToLabel.AutoSize = True
        BelongsToLabel.BackColor = System.Drawing.Color.Transparent
        BelongsToLabel.Location = New System.Drawing.Point(17, 362)
        BelongsToLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        BelongsToLabel.Name = "BelongsToLabel"
        BelongsToLabel.Size = New System.Drawing.Size(60, 15)
        BelongsToLabel.TabIndex = 15
        BelongsToLabel.Text = "上级组:"
        BelongsToLabel.Visible = False
        '
        'GroupIDLabel
        '
        GroupIDLabel.AutoSize = True
        GroupIDLabel.BackColor = System.Drawing.Color.Transparent
        GroupIDLabel.Location = New System.Drawing.Point(17, 400)
        GroupIDLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        GroupIDLabel.Name = "GroupIDLabel"
        GroupIDLabel.Size = New System.Drawing.Size(79, 15)
        GroupIDLabel.TabIndex = 17
        GroupIDLabel.Text = "group ID:"
        GroupIDLabel.Visible = False
        '
        'GroupNameLabel
        '
        GroupNameLabel.AutoSize = True
        GroupNameLabel.BackColor = System.Drawing.Color.Transparent
        GroupNameLabel.Location = New System.Drawing.Point(17, 77)
        GroupNameLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        GroupNameLabel.Name = "GroupNameLabel"
        GroupNameLabel.Size = New System.Drawing.Size(52, 15)
        GroupNameLabel.TabIndex = 19
        GroupNameLabel.Text = "组名："
        '
        'ManagerLabel
        '
        ManagerLabel.AutoSize = True
        ManagerLabel.BackColor = System.Drawing.Color.Transparent
        ManagerLabel.Location = New System.Drawing.Point(17, 110)
        ManagerLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        ManagerLabel.Name = "ManagerLabel"
        ManagerLabel.Size = New System.Drawing.Size(75, 15)
        ManagerLabel.TabIndex = 21
        ManagerLabel.Text = "组管理员:"
        '
        'PhoneLabel
        '
        PhoneLabel.AutoSize = True
        PhoneLabel.BackColor = System.Drawing.Color.Transparent
        PhoneLabel.Location = New System.Drawing.Point(17, 237)
        PhoneLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        PhoneLabel.Name = "PhoneLabel"
        PhoneLabel.Size = New System.Drawing.Size(75, 15)
        PhoneLabel.TabIndex = 23
        PhoneLabel.Text = "联系电话:"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBoxMain)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.AutoScroll = True
        Me.SplitContainer1.Panel2.Controls.Add(Me.YGroupBox1)
        Me.SplitContainer1.Size = New System.Drawing.Size(764, 469)
        Me.SplitContainer1.SplitterDistance = 376
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 0
        '
        'GroupBoxMain
        '
        Me.GroupBoxMain.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxMain.BackgroundImage = CType(resources.GetObject("GroupBoxMain.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxMain.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxMain.Controls.Add(Me.TreeViewGroupList)
        Me.GroupBoxMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxMain.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxMain.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxMain.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMain.Name = "GroupBoxMain"
        Me.GroupBoxMain.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMain.Size = New System.Drawing.Size(376, 469)
        Me.GroupBoxMain.TabIndex = 4
        Me.GroupBoxMain.TabStop = False
        Me.GroupBoxMain.Text = "组列表"
        '
        'TreeViewGroupList
        '
        Me.TreeViewGroupList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewGroupList.Location = New System.Drawing.Point(4, 4)
        Me.TreeViewGroupList.Margin = New System.Windows.Forms.Padding(4)
        Me.TreeViewGroupList.Name = "TreeViewGroupList"
        Me.TreeViewGroupList.Size = New System.Drawing.Size(368, 461)
        Me.TreeViewGroupList.TabIndex = 0
        '
        'YGroupBox1
        '
        Me.YGroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox1.BackgroundImage = CType(resources.GetObject("YGroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.YGroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YGroupBox1.Controls.Add(Me.Label3)
        Me.YGroupBox1.Controls.Add(Me.Label2)
        Me.YGroupBox1.Controls.Add(Me.CheckBoxIsShare)
        Me.YGroupBox1.Controls.Add(Me.Label1)
        Me.YGroupBox1.Controls.Add(GroupNameLabel)
        Me.YGroupBox1.Controls.Add(AddrLabel)
        Me.YGroupBox1.Controls.Add(Me.ButtonAdd)
        Me.YGroupBox1.Controls.Add(Me.AddrTextBox)
        Me.YGroupBox1.Controls.Add(Me.ButtonModify)
        Me.YGroupBox1.Controls.Add(BelongsToLabel)
        Me.YGroupBox1.Controls.Add(Me.ButtonDelete)
        Me.YGroupBox1.Controls.Add(Me.BelongsToTextBox)
        Me.YGroupBox1.Controls.Add(Me.PhoneTextBox)
        Me.YGroupBox1.Controls.Add(GroupIDLabel)
        Me.YGroupBox1.Controls.Add(PhoneLabel)
        Me.YGroupBox1.Controls.Add(Me.GroupIDTextBox)
        Me.YGroupBox1.Controls.Add(Me.ManagerTextBox)
        Me.YGroupBox1.Controls.Add(ManagerLabel)
        Me.YGroupBox1.Controls.Add(Me.GroupNameTextBox)
        Me.YGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox1.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.YGroupBox1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.YGroupBox1.Name = "YGroupBox1"
        Me.YGroupBox1.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.YGroupBox1.Size = New System.Drawing.Size(383, 469)
        Me.YGroupBox1.TabIndex = 25
        Me.YGroupBox1.TabStop = False
        Me.YGroupBox1.Text = "分组详细"
        '
        'ButtonAdd
        '
        Me.ButtonAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAdd.BackColor = System.Drawing.Color.Transparent
        Me.ButtonAdd.BackgroundImage = CType(resources.GetObject("ButtonAdd.BackgroundImage"), System.Drawing.Image)
        Me.ButtonAdd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonAdd.FlatAppearance.BorderSize = 0
        Me.ButtonAdd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAdd.ForeColor = System.Drawing.Color.Black
        Me.ButtonAdd.Location = New System.Drawing.Point(19, 323)
        Me.ButtonAdd.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.Size = New System.Drawing.Size(90, 30)
        Me.ButtonAdd.TabIndex = 2
        Me.ButtonAdd.Text = "添加"
        Me.ButtonAdd.UseVisualStyleBackColor = False
        '
        'AddrTextBox
        '
        Me.AddrTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassGroupBindingSource, "GroupAddress", True))
        Me.AddrTextBox.Location = New System.Drawing.Point(119, 140)
        Me.AddrTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.AddrTextBox.Multiline = True
        Me.AddrTextBox.Name = "AddrTextBox"
        Me.AddrTextBox.Size = New System.Drawing.Size(237, 86)
        Me.AddrTextBox.TabIndex = 14
        '
        'ClassGroupBindingSource
        '
        Me.ClassGroupBindingSource.DataSource = GetType(WindowsControlLibrary.ClassGroup)
        '
        'ButtonModify
        '
        Me.ButtonModify.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonModify.BackColor = System.Drawing.Color.Transparent
        Me.ButtonModify.BackgroundImage = CType(resources.GetObject("ButtonModify.BackgroundImage"), System.Drawing.Image)
        Me.ButtonModify.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonModify.FlatAppearance.BorderSize = 0
        Me.ButtonModify.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonModify.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonModify.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonModify.ForeColor = System.Drawing.Color.Black
        Me.ButtonModify.Location = New System.Drawing.Point(127, 323)
        Me.ButtonModify.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonModify.Name = "ButtonModify"
        Me.ButtonModify.Size = New System.Drawing.Size(90, 30)
        Me.ButtonModify.TabIndex = 3
        Me.ButtonModify.Text = "修改"
        Me.ButtonModify.UseVisualStyleBackColor = False
        '
        'ButtonDelete
        '
        Me.ButtonDelete.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDelete.BackColor = System.Drawing.Color.Transparent
        Me.ButtonDelete.BackgroundImage = CType(resources.GetObject("ButtonDelete.BackgroundImage"), System.Drawing.Image)
        Me.ButtonDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonDelete.FlatAppearance.BorderSize = 0
        Me.ButtonDelete.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonDelete.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDelete.ForeColor = System.Drawing.Color.Black
        Me.ButtonDelete.Location = New System.Drawing.Point(235, 323)
        Me.ButtonDelete.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonDelete.Name = "ButtonDelete"
        Me.ButtonDelete.Size = New System.Drawing.Size(90, 30)
        Me.ButtonDelete.TabIndex = 4
        Me.ButtonDelete.Text = "删除"
        Me.ButtonDelete.UseVisualStyleBackColor = False
        '
        'BelongsToTextBox
        '
        Me.BelongsToTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassGroupBindingSource, "belongto", True))
        Me.BelongsToTextBox.Location = New System.Drawing.Point(119, 359)
        Me.BelongsToTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.BelongsToTextBox.Name = "BelongsToTextBox"
        Me.BelongsToTextBox.Size = New System.Drawing.Size(133, 25)
        Me.BelongsToTextBox.TabIndex = 16
        Me.BelongsToTextBox.Visible = False
        '
        'PhoneTextBox
        '
        Me.PhoneTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassGroupBindingSource, "GroupPhone", True))
        Me.PhoneTextBox.Location = New System.Drawing.Point(119, 233)
        Me.PhoneTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.PhoneTextBox.Name = "PhoneTextBox"
        Me.PhoneTextBox.Size = New System.Drawing.Size(133, 25)
        Me.PhoneTextBox.TabIndex = 24
        '
        'GroupIDTextBox
        '
        Me.GroupIDTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassGroupBindingSource, "groupID", True))
        Me.GroupIDTextBox.Location = New System.Drawing.Point(119, 396)
        Me.GroupIDTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupIDTextBox.Name = "GroupIDTextBox"
        Me.GroupIDTextBox.Size = New System.Drawing.Size(133, 25)
        Me.GroupIDTextBox.TabIndex = 18
        Me.GroupIDTextBox.Visible = False
        '
        'ManagerTextBox
        '
        Me.ManagerTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassGroupBindingSource, "GroupManager", True))
        Me.ManagerTextBox.Location = New System.Drawing.Point(119, 106)
        Me.ManagerTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.ManagerTextBox.Name = "ManagerTextBox"
        Me.ManagerTextBox.Size = New System.Drawing.Size(237, 25)
        Me.ManagerTextBox.TabIndex = 22
        '
        'GroupNameTextBox
        '
        Me.GroupNameTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassGroupBindingSource, "GroupName", True))
        Me.GroupNameTextBox.Location = New System.Drawing.Point(119, 73)
        Me.GroupNameTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupNameTextBox.Name = "GroupNameTextBox"
        Me.GroupNameTextBox.Size = New System.Drawing.Size(237, 25)
        Me.GroupNameTextBox.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 268)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 15)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "公共分组:"
        '
        'CheckBoxIsShare
        '
        Me.CheckBoxIsShare.AutoSize = True
        Me.CheckBoxIsShare.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.ClassGroupBindingSource, "IsShare", True))
        Me.CheckBoxIsShare.Location = New System.Drawing.Point(119, 266)
        Me.CheckBoxIsShare.Name = "CheckBoxIsShare"
        Me.CheckBoxIsShare.Size = New System.Drawing.Size(18, 17)
        Me.CheckBoxIsShare.TabIndex = 26
        Me.CheckBoxIsShare.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 294)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 15)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "创建日期:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClassGroupBindingSource, "CreateDate", True))
        Me.Label3.Location = New System.Drawing.Point(116, 294)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 15)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Label3"
        '
        'FrmGroupManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(764, 469)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "FrmGroupManager"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "分组管理"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBoxMain.ResumeLayout(False)
        Me.YGroupBox1.ResumeLayout(False)
        Me.YGroupBox1.PerformLayout()
        CType(Me.ClassGroupBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
