<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormAlertTypeSelect
    Inherits WindowsControlLibrary.MyControls.YWinForm

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAlertTypeSelect))
        Me.TableLayoutPanelMain = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.GroupBoxMain = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.CheckedListBoxMain = New System.Windows.Forms.CheckedListBox()
        Me.PanelMain = New WindowsControlLibrary.MyControls.YPanel()
        Me.ButtonSelectAlert = New WindowsControlLibrary.MyControls.YNButton()
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.GroupBoxMain.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanelMain
        '
        Me.TableLayoutPanelMain.ColumnCount = 1
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.Controls.Add(Me.GroupBoxMain, 0, 0)
        Me.TableLayoutPanelMain.Controls.Add(Me.PanelMain, 0, 1)
        Me.TableLayoutPanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelMain.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 2
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 89.0625!))
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.9375!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(389, 400)
        Me.TableLayoutPanelMain.TabIndex = 0
        '
        'GroupBoxMain
        '
        Me.GroupBoxMain.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxMain.BackgroundImage = CType(resources.GetObject("GroupBoxMain.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxMain.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxMain.Controls.Add(Me.CheckedListBoxMain)
        Me.GroupBoxMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxMain.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxMain.Location = New System.Drawing.Point(4, 4)
        Me.GroupBoxMain.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMain.Name = "GroupBoxMain"
        Me.GroupBoxMain.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMain.Size = New System.Drawing.Size(381, 348)
        Me.GroupBoxMain.TabIndex = 0
        Me.GroupBoxMain.Text = "选择报警类型"
        '
        'CheckedListBoxMain
        '
        Me.CheckedListBoxMain.CheckOnClick = True
        Me.CheckedListBoxMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckedListBoxMain.FormattingEnabled = True
        Me.CheckedListBoxMain.Items.AddRange(New Object() {"ACC断报警", "ACC检测线故障", "GPS短路报警", "GPS开路报警", "GSM漫游报警", "超时驾驶报警", "超速报警", "超压报警", "超载报警", "低电报警", "断电报警", "断线报警", "断油断电报警", "非法开门报警", "非法启动报警", "非法移动报警", "劫持报警", "紧急报警", "喇叭开", "手柄故障", "停车报警", "停车不熄火报警", "停车超时报警", "偷油报警", "网关报警", "温度报警", "限制时段报警", "移动报警", "终端布防"})
        Me.CheckedListBoxMain.Location = New System.Drawing.Point(4, 4)
        Me.CheckedListBoxMain.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckedListBoxMain.MultiColumn = True
        Me.CheckedListBoxMain.Name = "CheckedListBoxMain"
        Me.CheckedListBoxMain.Size = New System.Drawing.Size(373, 340)
        Me.CheckedListBoxMain.Sorted = True
        Me.CheckedListBoxMain.TabIndex = 0
        Me.CheckedListBoxMain.UseCompatibleTextRendering = True
        '
        'PanelMain
        '
        Me.PanelMain.Controls.Add(Me.ButtonSelectAlert)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMain.Location = New System.Drawing.Point(4, 360)
        Me.PanelMain.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(381, 36)
        Me.PanelMain.TabIndex = 1
        '
        'ButtonSelectAlert
        '
        Me.ButtonSelectAlert.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonSelectAlert.BackColor = System.Drawing.Color.Transparent
        Me.ButtonSelectAlert.BackgroundImage = CType(resources.GetObject("ButtonSelectAlert.BackgroundImage"), System.Drawing.Image)
        Me.ButtonSelectAlert.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonSelectAlert.FlatAppearance.BorderSize = 0
        Me.ButtonSelectAlert.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonSelectAlert.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonSelectAlert.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSelectAlert.ForeColor = System.Drawing.Color.Black
        Me.ButtonSelectAlert.Location = New System.Drawing.Point(129, 3)
        Me.ButtonSelectAlert.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonSelectAlert.Name = "ButtonSelectAlert"
        Me.ButtonSelectAlert.Size = New System.Drawing.Size(90, 30)
        Me.ButtonSelectAlert.TabIndex = 0
        Me.ButtonSelectAlert.Text = "确定"
        Me.ButtonSelectAlert.UseVisualStyleBackColor = False
        '
        'FormAlertTypeSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(389, 400)
        Me.Controls.Add(Me.TableLayoutPanelMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormAlertTypeSelect"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "报警类型选择"
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.GroupBoxMain.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
