<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTangCI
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTangCI))
        Me.TableLayoutPanelMain = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.GroupBoxZoneList = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ListViewZoneList = New System.Windows.Forms.ListView()
        Me.GroupBoxVehicleList = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.TreeViewVehicleList = New System.Windows.Forms.TreeView()
        Me.GroupBoxTangCi = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ListViewTangCi = New System.Windows.Forms.ListView()
        Me.GroupBoxOpr = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ButtonSave = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonMoveDown = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonMoveUp = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonMoveOutAll = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonMoveInAll = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonMoveOut = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonMoveIn = New WindowsControlLibrary.MyControls.YNButton()
        Me.StatusStripMain = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.GroupBoxZoneList.SuspendLayout()
        Me.GroupBoxVehicleList.SuspendLayout()
        Me.GroupBoxTangCi.SuspendLayout()
        Me.GroupBoxOpr.SuspendLayout()
        Me.StatusStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanelMain
        '
        Me.TableLayoutPanelMain.ColumnCount = 4
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 400.0!))
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 133.0!))
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 400.0!))
        Me.TableLayoutPanelMain.Controls.Add(Me.GroupBoxZoneList, 3, 0)
        Me.TableLayoutPanelMain.Controls.Add(Me.GroupBoxVehicleList, 0, 0)
        Me.TableLayoutPanelMain.Controls.Add(Me.GroupBoxTangCi, 1, 0)
        Me.TableLayoutPanelMain.Controls.Add(Me.GroupBoxOpr, 2, 0)
        Me.TableLayoutPanelMain.Controls.Add(Me.StatusStripMain, 0, 1)
        Me.TableLayoutPanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelMain.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 2
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(1281, 556)
        Me.TableLayoutPanelMain.TabIndex = 0
        '
        'GroupBoxZoneList
        '
        Me.GroupBoxZoneList.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxZoneList.Controls.Add(Me.ListViewZoneList)
        Me.GroupBoxZoneList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxZoneList.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxZoneList.Location = New System.Drawing.Point(885, 4)
        Me.GroupBoxZoneList.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxZoneList.Name = "GroupBoxZoneList"
        Me.GroupBoxZoneList.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxZoneList.Size = New System.Drawing.Size(392, 510)
        Me.GroupBoxZoneList.TabIndex = 0
        Me.GroupBoxZoneList.Text = "区域列表"
        '
        'ListViewZoneList
        '
        Me.ListViewZoneList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewZoneList.FullRowSelect = True
        Me.ListViewZoneList.GridLines = True
        Me.ListViewZoneList.Location = New System.Drawing.Point(4, 4)
        Me.ListViewZoneList.Margin = New System.Windows.Forms.Padding(4)
        Me.ListViewZoneList.Name = "ListViewZoneList"
        Me.ListViewZoneList.Size = New System.Drawing.Size(384, 502)
        Me.ListViewZoneList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewZoneList.TabIndex = 0
        Me.ListViewZoneList.UseCompatibleStateImageBehavior = False
        Me.ListViewZoneList.View = System.Windows.Forms.View.Details
        '
        'GroupBoxVehicleList
        '
        Me.GroupBoxVehicleList.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxVehicleList.Controls.Add(Me.TreeViewVehicleList)
        Me.GroupBoxVehicleList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxVehicleList.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxVehicleList.Location = New System.Drawing.Point(4, 4)
        Me.GroupBoxVehicleList.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxVehicleList.Name = "GroupBoxVehicleList"
        Me.GroupBoxVehicleList.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxVehicleList.Size = New System.Drawing.Size(392, 510)
        Me.GroupBoxVehicleList.TabIndex = 1
        Me.GroupBoxVehicleList.Text = "车辆列表"
        '
        'TreeViewVehicleList
        '
        Me.TreeViewVehicleList.CheckBoxes = True
        Me.TreeViewVehicleList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewVehicleList.Location = New System.Drawing.Point(4, 4)
        Me.TreeViewVehicleList.Margin = New System.Windows.Forms.Padding(4)
        Me.TreeViewVehicleList.Name = "TreeViewVehicleList"
        Me.TreeViewVehicleList.Size = New System.Drawing.Size(384, 502)
        Me.TreeViewVehicleList.TabIndex = 0
        '
        'GroupBoxTangCi
        '
        Me.GroupBoxTangCi.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxTangCi.Controls.Add(Me.ListViewTangCi)
        Me.GroupBoxTangCi.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxTangCi.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxTangCi.Location = New System.Drawing.Point(404, 4)
        Me.GroupBoxTangCi.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxTangCi.Name = "GroupBoxTangCi"
        Me.GroupBoxTangCi.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxTangCi.Size = New System.Drawing.Size(340, 510)
        Me.GroupBoxTangCi.TabIndex = 2
        Me.GroupBoxTangCi.Text = "趟次顺序列表"
        '
        'ListViewTangCi
        '
        Me.ListViewTangCi.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewTangCi.FullRowSelect = True
        Me.ListViewTangCi.GridLines = True
        Me.ListViewTangCi.Location = New System.Drawing.Point(4, 4)
        Me.ListViewTangCi.Margin = New System.Windows.Forms.Padding(4)
        Me.ListViewTangCi.Name = "ListViewTangCi"
        Me.ListViewTangCi.Size = New System.Drawing.Size(332, 502)
        Me.ListViewTangCi.TabIndex = 0
        Me.ListViewTangCi.UseCompatibleStateImageBehavior = False
        Me.ListViewTangCi.View = System.Windows.Forms.View.Details
        '
        'GroupBoxOpr
        '
        Me.GroupBoxOpr.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxOpr.Controls.Add(Me.ButtonSave)
        Me.GroupBoxOpr.Controls.Add(Me.ButtonMoveDown)
        Me.GroupBoxOpr.Controls.Add(Me.ButtonMoveUp)
        Me.GroupBoxOpr.Controls.Add(Me.ButtonMoveOutAll)
        Me.GroupBoxOpr.Controls.Add(Me.ButtonMoveInAll)
        Me.GroupBoxOpr.Controls.Add(Me.ButtonMoveOut)
        Me.GroupBoxOpr.Controls.Add(Me.ButtonMoveIn)
        Me.GroupBoxOpr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxOpr.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxOpr.Location = New System.Drawing.Point(752, 4)
        Me.GroupBoxOpr.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxOpr.Name = "GroupBoxOpr"
        Me.GroupBoxOpr.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxOpr.Size = New System.Drawing.Size(125, 510)
        Me.GroupBoxOpr.TabIndex = 3
        Me.GroupBoxOpr.Text = "操作列表"
        '
        'ButtonSave
        '
        Me.ButtonSave.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonSave.BackColor = System.Drawing.Color.Transparent
        Me.ButtonSave.BackgroundImage = CType(resources.GetObject("ButtonSave.BackgroundImage"), System.Drawing.Image)
        Me.ButtonSave.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonSave.FlatAppearance.BorderSize = 0
        Me.ButtonSave.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSave.ForeColor = System.Drawing.Color.Black
        Me.ButtonSave.Location = New System.Drawing.Point(3, 250)
        Me.ButtonSave.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(120, 38)
        Me.ButtonSave.TabIndex = 6
        Me.ButtonSave.Text = "保存"
        Me.ButtonSave.UseVisualStyleBackColor = False
        '
        'ButtonMoveDown
        '
        Me.ButtonMoveDown.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMoveDown.BackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveDown.BackgroundImage = CType(resources.GetObject("ButtonMoveDown.BackgroundImage"), System.Drawing.Image)
        Me.ButtonMoveDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonMoveDown.Enabled = False
        Me.ButtonMoveDown.FlatAppearance.BorderSize = 0
        Me.ButtonMoveDown.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveDown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMoveDown.ForeColor = System.Drawing.Color.Black
        Me.ButtonMoveDown.Location = New System.Drawing.Point(3, 212)
        Me.ButtonMoveDown.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonMoveDown.Name = "ButtonMoveDown"
        Me.ButtonMoveDown.Size = New System.Drawing.Size(120, 38)
        Me.ButtonMoveDown.TabIndex = 5
        Me.ButtonMoveDown.Text = "下移"
        Me.ButtonMoveDown.UseVisualStyleBackColor = False
        '
        'ButtonMoveUp
        '
        Me.ButtonMoveUp.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMoveUp.BackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveUp.BackgroundImage = CType(resources.GetObject("ButtonMoveUp.BackgroundImage"), System.Drawing.Image)
        Me.ButtonMoveUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonMoveUp.Enabled = False
        Me.ButtonMoveUp.FlatAppearance.BorderSize = 0
        Me.ButtonMoveUp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveUp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMoveUp.ForeColor = System.Drawing.Color.Black
        Me.ButtonMoveUp.Location = New System.Drawing.Point(3, 175)
        Me.ButtonMoveUp.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonMoveUp.Name = "ButtonMoveUp"
        Me.ButtonMoveUp.Size = New System.Drawing.Size(120, 38)
        Me.ButtonMoveUp.TabIndex = 4
        Me.ButtonMoveUp.Text = "上移"
        Me.ButtonMoveUp.UseVisualStyleBackColor = False
        '
        'ButtonMoveOutAll
        '
        Me.ButtonMoveOutAll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMoveOutAll.BackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveOutAll.BackgroundImage = CType(resources.GetObject("ButtonMoveOutAll.BackgroundImage"), System.Drawing.Image)
        Me.ButtonMoveOutAll.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonMoveOutAll.FlatAppearance.BorderSize = 0
        Me.ButtonMoveOutAll.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveOutAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveOutAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMoveOutAll.ForeColor = System.Drawing.Color.Black
        Me.ButtonMoveOutAll.Location = New System.Drawing.Point(3, 138)
        Me.ButtonMoveOutAll.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonMoveOutAll.Name = "ButtonMoveOutAll"
        Me.ButtonMoveOutAll.Size = New System.Drawing.Size(120, 38)
        Me.ButtonMoveOutAll.TabIndex = 3
        Me.ButtonMoveOutAll.Text = "全部移出》》"
        Me.ButtonMoveOutAll.UseVisualStyleBackColor = False
        '
        'ButtonMoveInAll
        '
        Me.ButtonMoveInAll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMoveInAll.BackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveInAll.BackgroundImage = CType(resources.GetObject("ButtonMoveInAll.BackgroundImage"), System.Drawing.Image)
        Me.ButtonMoveInAll.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonMoveInAll.FlatAppearance.BorderSize = 0
        Me.ButtonMoveInAll.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveInAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveInAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMoveInAll.ForeColor = System.Drawing.Color.Black
        Me.ButtonMoveInAll.Location = New System.Drawing.Point(3, 100)
        Me.ButtonMoveInAll.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonMoveInAll.Name = "ButtonMoveInAll"
        Me.ButtonMoveInAll.Size = New System.Drawing.Size(120, 38)
        Me.ButtonMoveInAll.TabIndex = 2
        Me.ButtonMoveInAll.Text = "《《全部移入"
        Me.ButtonMoveInAll.UseVisualStyleBackColor = False
        '
        'ButtonMoveOut
        '
        Me.ButtonMoveOut.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMoveOut.BackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveOut.BackgroundImage = CType(resources.GetObject("ButtonMoveOut.BackgroundImage"), System.Drawing.Image)
        Me.ButtonMoveOut.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonMoveOut.Enabled = False
        Me.ButtonMoveOut.FlatAppearance.BorderSize = 0
        Me.ButtonMoveOut.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveOut.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveOut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMoveOut.ForeColor = System.Drawing.Color.Black
        Me.ButtonMoveOut.Location = New System.Drawing.Point(3, 62)
        Me.ButtonMoveOut.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonMoveOut.Name = "ButtonMoveOut"
        Me.ButtonMoveOut.Size = New System.Drawing.Size(120, 38)
        Me.ButtonMoveOut.TabIndex = 1
        Me.ButtonMoveOut.Text = "移出》"
        Me.ButtonMoveOut.UseVisualStyleBackColor = False
        '
        'ButtonMoveIn
        '
        Me.ButtonMoveIn.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMoveIn.BackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveIn.BackgroundImage = CType(resources.GetObject("ButtonMoveIn.BackgroundImage"), System.Drawing.Image)
        Me.ButtonMoveIn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonMoveIn.Enabled = False
        Me.ButtonMoveIn.FlatAppearance.BorderSize = 0
        Me.ButtonMoveIn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveIn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveIn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMoveIn.ForeColor = System.Drawing.Color.Black
        Me.ButtonMoveIn.Location = New System.Drawing.Point(3, 25)
        Me.ButtonMoveIn.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonMoveIn.Name = "ButtonMoveIn"
        Me.ButtonMoveIn.Size = New System.Drawing.Size(120, 38)
        Me.ButtonMoveIn.TabIndex = 0
        Me.ButtonMoveIn.Text = "《移入"
        Me.ButtonMoveIn.UseVisualStyleBackColor = False
        '
        'StatusStripMain
        '
        Me.TableLayoutPanelMain.SetColumnSpan(Me.StatusStripMain, 4)
        Me.StatusStripMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatusStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel})
        Me.StatusStripMain.Location = New System.Drawing.Point(0, 518)
        Me.StatusStripMain.Name = "StatusStripMain"
        Me.StatusStripMain.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStripMain.Size = New System.Drawing.Size(1281, 38)
        Me.StatusStripMain.TabIndex = 4
        Me.StatusStripMain.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel
        '
        Me.ToolStripStatusLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripStatusLabel.Name = "ToolStripStatusLabel"
        Me.ToolStripStatusLabel.Size = New System.Drawing.Size(1261, 33)
        Me.ToolStripStatusLabel.Spring = True
        Me.ToolStripStatusLabel.Text = "状态栏"
        Me.ToolStripStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormTangCI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1281, 556)
        Me.Controls.Add(Me.TableLayoutPanelMain)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = Global.Pelnera.My.Resources.Resources.gpsico
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormTangCI"
        Me.TabText = "趟次管理"
        Me.Text = "趟次管理"
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.TableLayoutPanelMain.PerformLayout()
        Me.GroupBoxZoneList.ResumeLayout(False)
        Me.GroupBoxVehicleList.ResumeLayout(False)
        Me.GroupBoxTangCi.ResumeLayout(False)
        Me.GroupBoxOpr.ResumeLayout(False)
        Me.StatusStripMain.ResumeLayout(False)
        Me.StatusStripMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanelMain As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents GroupBoxZoneList As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents GroupBoxVehicleList As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents GroupBoxTangCi As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents GroupBoxOpr As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents ButtonMoveOutAll As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonMoveInAll As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonMoveOut As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonMoveIn As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonMoveDown As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonMoveUp As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents TreeViewVehicleList As System.Windows.Forms.TreeView
    Friend WithEvents ListViewZoneList As System.Windows.Forms.ListView
    Friend WithEvents ListViewTangCi As System.Windows.Forms.ListView
    Friend WithEvents ButtonSave As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents StatusStripMain As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
End Class
