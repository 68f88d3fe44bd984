<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogBatchOffline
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogBatchOffline))
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.OK_Button = New WindowsControlLibrary.MyControls.YNButton()
        Me.Cancel_Button = New WindowsControlLibrary.MyControls.YNButton()
        Me.LabelDisplayDetails = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxSelectCause = New System.Windows.Forms.ComboBox()
        Me.LabelWhyOffline = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxOther = New System.Windows.Forms.TextBox()
        Me.LabelBatch = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxBatchDetails = New System.Windows.Forms.TextBox()
        Me.LabelWhoBatch = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxWhoBatch = New System.Windows.Forms.TextBox()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(117, 316)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(218, 49)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackColor = System.Drawing.Color.Transparent
        Me.OK_Button.BackgroundImage = CType(resources.GetObject("OK_Button.BackgroundImage"), System.Drawing.Image)
        Me.OK_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.OK_Button.FlatAppearance.BorderSize = 0
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.ForeColor = System.Drawing.Color.Black
        Me.OK_Button.Location = New System.Drawing.Point(9, 9)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(90, 30)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.BackColor = System.Drawing.Color.Transparent
        Me.Cancel_Button.BackgroundImage = CType(resources.GetObject("Cancel_Button.BackgroundImage"), System.Drawing.Image)
        Me.Cancel_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatAppearance.BorderSize = 0
        Me.Cancel_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Cancel_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel_Button.ForeColor = System.Drawing.Color.Black
        Me.Cancel_Button.Location = New System.Drawing.Point(113, 4)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(90, 30)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'LabelDisplayDetails
        '
        Me.LabelDisplayDetails.BackColor = System.Drawing.Color.Transparent
        Me.LabelDisplayDetails.Location = New System.Drawing.Point(3, 2)
        Me.LabelDisplayDetails.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelDisplayDetails.Name = "LabelDisplayDetails"
        Me.LabelDisplayDetails.Size = New System.Drawing.Size(340, 44)
        Me.LabelDisplayDetails.TabIndex = 1
        Me.LabelDisplayDetails.Text = "车牌号"
        '
        'ComboBoxSelectCause
        '
        Me.ComboBoxSelectCause.FormattingEnabled = True
        Me.ComboBoxSelectCause.Items.AddRange(New Object() {"关机", "其他", "欠费停机", "设备损坏", "未知，需现场检修", "无法接通"})
        Me.ComboBoxSelectCause.Location = New System.Drawing.Point(101, 45)
        Me.ComboBoxSelectCause.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxSelectCause.Name = "ComboBoxSelectCause"
        Me.ComboBoxSelectCause.Size = New System.Drawing.Size(240, 23)
        Me.ComboBoxSelectCause.Sorted = True
        Me.ComboBoxSelectCause.TabIndex = 2
        '
        'LabelWhyOffline
        '
        Me.LabelWhyOffline.AutoSize = True
        Me.LabelWhyOffline.BackColor = System.Drawing.Color.Transparent
        Me.LabelWhyOffline.Location = New System.Drawing.Point(3, 50)
        Me.LabelWhyOffline.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelWhyOffline.Name = "LabelWhyOffline"
        Me.LabelWhyOffline.Size = New System.Drawing.Size(82, 15)
        Me.LabelWhyOffline.TabIndex = 3
        Me.LabelWhyOffline.Text = "离线原因："
        '
        'TextBoxOther
        '
        Me.TextBoxOther.Enabled = False
        Me.TextBoxOther.Location = New System.Drawing.Point(5, 75)
        Me.TextBoxOther.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxOther.Multiline = True
        Me.TextBoxOther.Name = "TextBoxOther"
        Me.TextBoxOther.Size = New System.Drawing.Size(337, 98)
        Me.TextBoxOther.TabIndex = 4
        '
        'LabelBatch
        '
        Me.LabelBatch.AutoSize = True
        Me.LabelBatch.BackColor = System.Drawing.Color.Transparent
        Me.LabelBatch.Location = New System.Drawing.Point(5, 175)
        Me.LabelBatch.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelBatch.Name = "LabelBatch"
        Me.LabelBatch.Size = New System.Drawing.Size(82, 15)
        Me.LabelBatch.TabIndex = 5
        Me.LabelBatch.Text = "如何处理："
        '
        'TextBoxBatchDetails
        '
        Me.TextBoxBatchDetails.Location = New System.Drawing.Point(8, 194)
        Me.TextBoxBatchDetails.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxBatchDetails.Multiline = True
        Me.TextBoxBatchDetails.Name = "TextBoxBatchDetails"
        Me.TextBoxBatchDetails.Size = New System.Drawing.Size(335, 68)
        Me.TextBoxBatchDetails.TabIndex = 6
        '
        'LabelWhoBatch
        '
        Me.LabelWhoBatch.AutoSize = True
        Me.LabelWhoBatch.BackColor = System.Drawing.Color.Transparent
        Me.LabelWhoBatch.Location = New System.Drawing.Point(5, 275)
        Me.LabelWhoBatch.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelWhoBatch.Name = "LabelWhoBatch"
        Me.LabelWhoBatch.Size = New System.Drawing.Size(82, 15)
        Me.LabelWhoBatch.TabIndex = 7
        Me.LabelWhoBatch.Text = "处理人员："
        '
        'TextBoxWhoBatch
        '
        Me.TextBoxWhoBatch.Location = New System.Drawing.Point(101, 275)
        Me.TextBoxWhoBatch.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxWhoBatch.Name = "TextBoxWhoBatch"
        Me.TextBoxWhoBatch.Size = New System.Drawing.Size(240, 25)
        Me.TextBoxWhoBatch.TabIndex = 8
        '
        'DialogBatchOffline
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(351, 364)
        Me.Controls.Add(Me.TextBoxWhoBatch)
        Me.Controls.Add(Me.LabelWhoBatch)
        Me.Controls.Add(Me.TextBoxBatchDetails)
        Me.Controls.Add(Me.LabelBatch)
        Me.Controls.Add(Me.TextBoxOther)
        Me.Controls.Add(Me.LabelWhyOffline)
        Me.Controls.Add(Me.ComboBoxSelectCause)
        Me.Controls.Add(Me.LabelDisplayDetails)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogBatchOffline"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "处理离线"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
