<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogSelectColorWidth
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogSelectColorWidth))
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.OK_Button = New WindowsControlLibrary.MyControls.YNButton()
        Me.Cancel_Button = New WindowsControlLibrary.MyControls.YNButton()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.LabelColor = New WindowsControlLibrary.MyControls.YLabel()
        Me.ButtonColor = New WindowsControlLibrary.MyControls.YNButton()
        Me.LabelWidth = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxWidth = New System.Windows.Forms.ComboBox()
        Me.LabelLineName = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxLineName = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(81, 244)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(218, 51)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackColor = System.Drawing.Color.Transparent
        Me.OK_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.OK_Button.FlatAppearance.BorderSize = 0
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.ForeColor = System.Drawing.Color.Black
        Me.OK_Button.Location = New System.Drawing.Point(4, 5)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(90, 30)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.BackColor = System.Drawing.Color.Transparent
        Me.Cancel_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatAppearance.BorderSize = 0
        Me.Cancel_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Cancel_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel_Button.ForeColor = System.Drawing.Color.Black
        Me.Cancel_Button.Location = New System.Drawing.Point(113, 5)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(90, 30)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'LabelColor
        '
        Me.LabelColor.AutoSize = True
        Me.LabelColor.Location = New System.Drawing.Point(57, 109)
        Me.LabelColor.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelColor.Name = "LabelColor"
        Me.LabelColor.Size = New System.Drawing.Size(37, 15)
        Me.LabelColor.TabIndex = 1
        Me.LabelColor.Text = "颜色"
        '
        'ButtonColor
        '
        Me.ButtonColor.BackColor = System.Drawing.Color.Transparent
        Me.ButtonColor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonColor.FlatAppearance.BorderSize = 0
        Me.ButtonColor.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonColor.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonColor.ForeColor = System.Drawing.Color.Black
        Me.ButtonColor.Location = New System.Drawing.Point(127, 109)
        Me.ButtonColor.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonColor.Name = "ButtonColor"
        Me.ButtonColor.Size = New System.Drawing.Size(133, 29)
        Me.ButtonColor.TabIndex = 2
        Me.ButtonColor.Text = "选择颜色"
        Me.ButtonColor.UseVisualStyleBackColor = False
        '
        'LabelWidth
        '
        Me.LabelWidth.AutoSize = True
        Me.LabelWidth.Location = New System.Drawing.Point(60, 179)
        Me.LabelWidth.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelWidth.Name = "LabelWidth"
        Me.LabelWidth.Size = New System.Drawing.Size(37, 15)
        Me.LabelWidth.TabIndex = 3
        Me.LabelWidth.Text = "宽度"
        '
        'ComboBoxWidth
        '
        Me.ComboBoxWidth.FormattingEnabled = True
        Me.ComboBoxWidth.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.ComboBoxWidth.Location = New System.Drawing.Point(127, 179)
        Me.ComboBoxWidth.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBoxWidth.Name = "ComboBoxWidth"
        Me.ComboBoxWidth.Size = New System.Drawing.Size(132, 23)
        Me.ComboBoxWidth.Sorted = True
        Me.ComboBoxWidth.TabIndex = 4
        Me.ComboBoxWidth.Text = "1"
        '
        'LabelLineName
        '
        Me.LabelLineName.AutoSize = True
        Me.LabelLineName.Location = New System.Drawing.Point(60, 39)
        Me.LabelLineName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelLineName.Name = "LabelLineName"
        Me.LabelLineName.Size = New System.Drawing.Size(37, 15)
        Me.LabelLineName.TabIndex = 5
        Me.LabelLineName.Text = "名称"
        '
        'TextBoxLineName
        '
        Me.TextBoxLineName.Location = New System.Drawing.Point(127, 35)
        Me.TextBoxLineName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxLineName.Name = "TextBoxLineName"
        Me.TextBoxLineName.Size = New System.Drawing.Size(132, 25)
        Me.TextBoxLineName.TabIndex = 6
        '
        'DialogSelectColorWidth
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(315, 291)
        Me.Controls.Add(Me.TextBoxLineName)
        Me.Controls.Add(Me.LabelLineName)
        Me.Controls.Add(Me.ComboBoxWidth)
        Me.Controls.Add(Me.LabelWidth)
        Me.Controls.Add(Me.ButtonColor)
        Me.Controls.Add(Me.LabelColor)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogSelectColorWidth"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "颜色选择"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
