<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormComOilSet
    Inherits WindowsControlLibrary.MyControls.YWinForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormComOilSet))
        Me.GroupBoxComOilSet = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.LabelComType = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxComType = New System.Windows.Forms.ComboBox()
        Me.CheckBoxIsRoll = New System.Windows.Forms.CheckBox()
        Me.TextBoxSensorLen = New System.Windows.Forms.TextBox()
        Me.LabelSensorLen = New WindowsControlLibrary.MyControls.YLabel()
        Me.Label1 = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxOilBoxHeight = New System.Windows.Forms.TextBox()
        Me.LabelOilBoxHeight = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxOilBox = New System.Windows.Forms.TextBox()
        Me.LabelOilBox = New WindowsControlLibrary.MyControls.YLabel()
        Me.CheckBoxEnableComOil = New System.Windows.Forms.CheckBox()
        Me.ButtonComOilSet = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonComOilSetClose = New WindowsControlLibrary.MyControls.YNButton()
        Me.GroupBoxComOilSet.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxComOilSet
        '
        Me.GroupBoxComOilSet.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxComOilSet.BackgroundImage = CType(resources.GetObject("GroupBoxComOilSet.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxComOilSet.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxComOilSet.Controls.Add(Me.LabelComType)
        Me.GroupBoxComOilSet.Controls.Add(Me.ComboBoxComType)
        Me.GroupBoxComOilSet.Controls.Add(Me.CheckBoxIsRoll)
        Me.GroupBoxComOilSet.Controls.Add(Me.TextBoxSensorLen)
        Me.GroupBoxComOilSet.Controls.Add(Me.LabelSensorLen)
        Me.GroupBoxComOilSet.Controls.Add(Me.Label1)
        Me.GroupBoxComOilSet.Controls.Add(Me.TextBoxOilBoxHeight)
        Me.GroupBoxComOilSet.Controls.Add(Me.LabelOilBoxHeight)
        Me.GroupBoxComOilSet.Controls.Add(Me.TextBoxOilBox)
        Me.GroupBoxComOilSet.Controls.Add(Me.LabelOilBox)
        Me.GroupBoxComOilSet.Controls.Add(Me.CheckBoxEnableComOil)
        Me.GroupBoxComOilSet.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxComOilSet.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxComOilSet.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxComOilSet.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxComOilSet.Name = "GroupBoxComOilSet"
        Me.GroupBoxComOilSet.Size = New System.Drawing.Size(617, 203)
        Me.GroupBoxComOilSet.TabIndex = 0
        Me.GroupBoxComOilSet.Text = "参数设置"
        '
        'LabelComType
        '
        Me.LabelComType.AutoSize = True
        Me.LabelComType.BackColor = System.Drawing.Color.Transparent
        Me.LabelComType.Location = New System.Drawing.Point(237, 30)
        Me.LabelComType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelComType.Name = "LabelComType"
        Me.LabelComType.Size = New System.Drawing.Size(97, 15)
        Me.LabelComType.TabIndex = 12
        Me.LabelComType.Text = "传感器类型："
        '
        'ComboBoxComType
        '
        Me.ComboBoxComType.FormattingEnabled = True
        Me.ComboBoxComType.Items.AddRange(New Object() {"0", "1", "2"})
        Me.ComboBoxComType.Location = New System.Drawing.Point(348, 26)
        Me.ComboBoxComType.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxComType.Name = "ComboBoxComType"
        Me.ComboBoxComType.Size = New System.Drawing.Size(160, 23)
        Me.ComboBoxComType.TabIndex = 11
        Me.ComboBoxComType.Text = "0"
        '
        'CheckBoxIsRoll
        '
        Me.CheckBoxIsRoll.AutoSize = True
        Me.CheckBoxIsRoll.Location = New System.Drawing.Point(132, 26)
        Me.CheckBoxIsRoll.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxIsRoll.Name = "CheckBoxIsRoll"
        Me.CheckBoxIsRoll.Size = New System.Drawing.Size(89, 19)
        Me.CheckBoxIsRoll.TabIndex = 10
        Me.CheckBoxIsRoll.Text = "圆形油箱"
        '
        'TextBoxSensorLen
        '
        Me.TextBoxSensorLen.Location = New System.Drawing.Point(160, 138)
        Me.TextBoxSensorLen.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxSensorLen.Name = "TextBoxSensorLen"
        Me.TextBoxSensorLen.Size = New System.Drawing.Size(133, 25)
        Me.TextBoxSensorLen.TabIndex = 7
        '
        'LabelSensorLen
        '
        Me.LabelSensorLen.AutoSize = True
        Me.LabelSensorLen.BackColor = System.Drawing.Color.Transparent
        Me.LabelSensorLen.Location = New System.Drawing.Point(40, 138)
        Me.LabelSensorLen.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelSensorLen.Name = "LabelSensorLen"
        Me.LabelSensorLen.Size = New System.Drawing.Size(128, 15)
        Me.LabelSensorLen.TabIndex = 6
        Me.LabelSensorLen.Text = "传感器长度(米)："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(301, 100)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(292, 15)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "矩形油箱为高度，圆形油箱为圆柱体的长度"
        '
        'TextBoxOilBoxHeight
        '
        Me.TextBoxOilBoxHeight.Location = New System.Drawing.Point(160, 100)
        Me.TextBoxOilBoxHeight.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxOilBoxHeight.Name = "TextBoxOilBoxHeight"
        Me.TextBoxOilBoxHeight.Size = New System.Drawing.Size(133, 25)
        Me.TextBoxOilBoxHeight.TabIndex = 4
        '
        'LabelOilBoxHeight
        '
        Me.LabelOilBoxHeight.AutoSize = True
        Me.LabelOilBoxHeight.BackColor = System.Drawing.Color.Transparent
        Me.LabelOilBoxHeight.Location = New System.Drawing.Point(40, 100)
        Me.LabelOilBoxHeight.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelOilBoxHeight.Name = "LabelOilBoxHeight"
        Me.LabelOilBoxHeight.Size = New System.Drawing.Size(113, 15)
        Me.LabelOilBoxHeight.TabIndex = 3
        Me.LabelOilBoxHeight.Text = "油箱高度(米)："
        '
        'TextBoxOilBox
        '
        Me.TextBoxOilBox.Location = New System.Drawing.Point(160, 62)
        Me.TextBoxOilBox.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxOilBox.Name = "TextBoxOilBox"
        Me.TextBoxOilBox.Size = New System.Drawing.Size(133, 25)
        Me.TextBoxOilBox.TabIndex = 2
        '
        'LabelOilBox
        '
        Me.LabelOilBox.AutoSize = True
        Me.LabelOilBox.BackColor = System.Drawing.Color.Transparent
        Me.LabelOilBox.Location = New System.Drawing.Point(40, 62)
        Me.LabelOilBox.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelOilBox.Name = "LabelOilBox"
        Me.LabelOilBox.Size = New System.Drawing.Size(113, 15)
        Me.LabelOilBox.TabIndex = 1
        Me.LabelOilBox.Text = "油箱大小(升)："
        '
        'CheckBoxEnableComOil
        '
        Me.CheckBoxEnableComOil.AutoSize = True
        Me.CheckBoxEnableComOil.Location = New System.Drawing.Point(40, 25)
        Me.CheckBoxEnableComOil.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxEnableComOil.Name = "CheckBoxEnableComOil"
        Me.CheckBoxEnableComOil.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxEnableComOil.TabIndex = 0
        Me.CheckBoxEnableComOil.Text = "启用"
        '
        'ButtonComOilSet
        '
        Me.ButtonComOilSet.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonComOilSet.BackColor = System.Drawing.Color.Transparent
        Me.ButtonComOilSet.BackgroundImage = CType(resources.GetObject("ButtonComOilSet.BackgroundImage"), System.Drawing.Image)
        Me.ButtonComOilSet.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonComOilSet.FlatAppearance.BorderSize = 0
        Me.ButtonComOilSet.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonComOilSet.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonComOilSet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonComOilSet.ForeColor = System.Drawing.Color.Black
        Me.ButtonComOilSet.Location = New System.Drawing.Point(160, 208)
        Me.ButtonComOilSet.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonComOilSet.Name = "ButtonComOilSet"
        Me.ButtonComOilSet.Size = New System.Drawing.Size(90, 30)
        Me.ButtonComOilSet.TabIndex = 1
        Me.ButtonComOilSet.Text = "设置"
        Me.ButtonComOilSet.UseVisualStyleBackColor = False
        '
        'ButtonComOilSetClose
        '
        Me.ButtonComOilSetClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonComOilSetClose.BackColor = System.Drawing.Color.Transparent
        Me.ButtonComOilSetClose.BackgroundImage = CType(resources.GetObject("ButtonComOilSetClose.BackgroundImage"), System.Drawing.Image)
        Me.ButtonComOilSetClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonComOilSetClose.FlatAppearance.BorderSize = 0
        Me.ButtonComOilSetClose.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonComOilSetClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonComOilSetClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonComOilSetClose.ForeColor = System.Drawing.Color.Black
        Me.ButtonComOilSetClose.Location = New System.Drawing.Point(304, 208)
        Me.ButtonComOilSetClose.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonComOilSetClose.Name = "ButtonComOilSetClose"
        Me.ButtonComOilSetClose.Size = New System.Drawing.Size(90, 30)
        Me.ButtonComOilSetClose.TabIndex = 2
        Me.ButtonComOilSetClose.Text = "关闭"
        Me.ButtonComOilSetClose.UseVisualStyleBackColor = False
        '
        'FormComOilSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(617, 243)
        Me.Controls.Add(Me.ButtonComOilSetClose)
        Me.Controls.Add(Me.ButtonComOilSet)
        Me.Controls.Add(Me.GroupBoxComOilSet)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormComOilSet"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "油耗参数设置"
        Me.GroupBoxComOilSet.ResumeLayout(False)
        Me.GroupBoxComOilSet.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
