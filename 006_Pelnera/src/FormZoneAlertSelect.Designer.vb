<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormZoneAlertSelect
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
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormZoneAlertSelect))
        Me.TableLayoutPanelMain = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.GroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ListViewPointList = New System.Windows.Forms.ListView()
        Me.PanelBtnOk = New WindowsControlLibrary.MyControls.YPanel()
        Me.ButtonOK = New WindowsControlLibrary.MyControls.YNButton()
        Me.GroupBoxAlertType = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.CheckBoxOverSpeed = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOutZone = New System.Windows.Forms.CheckBox()
        Me.CheckBoxInZone = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PanelBtnOk.SuspendLayout()
        Me.GroupBoxAlertType.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanelMain
        '
        Me.TableLayoutPanelMain.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelMain.ColumnCount = 2
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 75.1606!))
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.8394!))
        Me.TableLayoutPanelMain.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanelMain.Controls.Add(Me.PanelBtnOk, 0, 1)
        Me.TableLayoutPanelMain.Controls.Add(Me.GroupBoxAlertType, 1, 0)
        Me.TableLayoutPanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelMain.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 2
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(623, 551)
        Me.TableLayoutPanelMain.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.ListViewPointList)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(460, 505)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.Text = "列表"
        '
        'ListViewPointList
        '
        Me.ListViewPointList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewPointList.GridLines = True
        Me.ListViewPointList.Location = New System.Drawing.Point(4, 4)
        Me.ListViewPointList.Margin = New System.Windows.Forms.Padding(4)
        Me.ListViewPointList.Name = "ListViewPointList"
        Me.ListViewPointList.Size = New System.Drawing.Size(452, 497)
        Me.ListViewPointList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewPointList.TabIndex = 0
        Me.ListViewPointList.UseCompatibleStateImageBehavior = False
        Me.ListViewPointList.View = System.Windows.Forms.View.Details
        '
        'PanelBtnOk
        '
        Me.PanelBtnOk.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanelMain.SetColumnSpan(Me.PanelBtnOk, 2)
        Me.PanelBtnOk.Controls.Add(Me.ButtonOK)
        Me.PanelBtnOk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBtnOk.Location = New System.Drawing.Point(4, 517)
        Me.PanelBtnOk.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelBtnOk.Name = "PanelBtnOk"
        Me.PanelBtnOk.Size = New System.Drawing.Size(615, 30)
        Me.PanelBtnOk.TabIndex = 2
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOK.BackColor = System.Drawing.Color.Transparent
        Me.ButtonOK.BackgroundImage = CType(resources.GetObject("ButtonOK.BackgroundImage"), System.Drawing.Image)
        Me.ButtonOK.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonOK.FlatAppearance.BorderSize = 0
        Me.ButtonOK.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOK.ForeColor = System.Drawing.Color.Black
        Me.ButtonOK.Location = New System.Drawing.Point(243, 1)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(100, 29)
        Me.ButtonOK.TabIndex = 0
        Me.ButtonOK.Text = "确定"
        Me.ButtonOK.UseVisualStyleBackColor = False
        '
        'GroupBoxAlertType
        '
        Me.GroupBoxAlertType.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxAlertType.Controls.Add(Me.CheckBoxOverSpeed)
        Me.GroupBoxAlertType.Controls.Add(Me.CheckBoxOutZone)
        Me.GroupBoxAlertType.Controls.Add(Me.CheckBoxInZone)
        Me.GroupBoxAlertType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxAlertType.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxAlertType.Location = New System.Drawing.Point(472, 4)
        Me.GroupBoxAlertType.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxAlertType.Name = "GroupBoxAlertType"
        Me.GroupBoxAlertType.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxAlertType.Size = New System.Drawing.Size(147, 505)
        Me.GroupBoxAlertType.TabIndex = 3
        Me.GroupBoxAlertType.Text = "报警类型"
        '
        'CheckBoxOverSpeed
        '
        Me.CheckBoxOverSpeed.AutoSize = True
        Me.CheckBoxOverSpeed.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxOverSpeed.Location = New System.Drawing.Point(9, 84)
        Me.CheckBoxOverSpeed.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxOverSpeed.Name = "CheckBoxOverSpeed"
        Me.CheckBoxOverSpeed.Size = New System.Drawing.Size(89, 19)
        Me.CheckBoxOverSpeed.TabIndex = 2
        Me.CheckBoxOverSpeed.Text = "超速报警"
        Me.CheckBoxOverSpeed.UseVisualStyleBackColor = False
        '
        'CheckBoxOutZone
        '
        Me.CheckBoxOutZone.AutoSize = True
        Me.CheckBoxOutZone.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxOutZone.Location = New System.Drawing.Point(9, 55)
        Me.CheckBoxOutZone.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxOutZone.Name = "CheckBoxOutZone"
        Me.CheckBoxOutZone.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxOutZone.TabIndex = 1
        Me.CheckBoxOutZone.Text = "出区域"
        Me.CheckBoxOutZone.UseVisualStyleBackColor = False
        '
        'CheckBoxInZone
        '
        Me.CheckBoxInZone.AutoSize = True
        Me.CheckBoxInZone.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxInZone.Location = New System.Drawing.Point(9, 26)
        Me.CheckBoxInZone.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxInZone.Name = "CheckBoxInZone"
        Me.CheckBoxInZone.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxInZone.TabIndex = 0
        Me.CheckBoxInZone.Text = "进区域"
        Me.CheckBoxInZone.UseVisualStyleBackColor = False
        '
        'FormZoneAlertSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 551)
        Me.Controls.Add(Me.TableLayoutPanelMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormZoneAlertSelect"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "报警类型选择"
        Me.TopMost = True
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.PanelBtnOk.ResumeLayout(False)
        Me.GroupBoxAlertType.ResumeLayout(False)
        Me.GroupBoxAlertType.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanelMain As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents ListViewPointList As System.Windows.Forms.ListView
    Friend WithEvents GroupBox1 As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents PanelBtnOk As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents ButtonOK As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents GroupBoxAlertType As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents CheckBoxOverSpeed As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxOutZone As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxInZone As System.Windows.Forms.CheckBox
End Class
