<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlUserConfig
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.GroupBoxUserConfig = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.TextBoxUserCfgZero = New System.Windows.Forms.TextBox()
        Me.LabelUserCfgZero = New System.Windows.Forms.Label()
        Me.TextBoxUserCfgFalse = New System.Windows.Forms.TextBox()
        Me.LabelUserCfgFalse = New System.Windows.Forms.Label()
        Me.TextBoxUserCfgTrue = New System.Windows.Forms.TextBox()
        Me.LabelUserCfgTrue = New System.Windows.Forms.Label()
        Me.TextBoxUserCfgHeader = New System.Windows.Forms.TextBox()
        Me.LabelUserCfgHeader = New System.Windows.Forms.Label()
        Me.CheckBoxIsEnable = New System.Windows.Forms.CheckBox()
        Me.GroupBoxUserConfig.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxUserConfig
        '
        Me.GroupBoxUserConfig.Controls.Add(Me.CheckBoxIsEnable)
        Me.GroupBoxUserConfig.Controls.Add(Me.TextBoxUserCfgZero)
        Me.GroupBoxUserConfig.Controls.Add(Me.LabelUserCfgZero)
        Me.GroupBoxUserConfig.Controls.Add(Me.TextBoxUserCfgFalse)
        Me.GroupBoxUserConfig.Controls.Add(Me.LabelUserCfgFalse)
        Me.GroupBoxUserConfig.Controls.Add(Me.TextBoxUserCfgTrue)
        Me.GroupBoxUserConfig.Controls.Add(Me.LabelUserCfgTrue)
        Me.GroupBoxUserConfig.Controls.Add(Me.TextBoxUserCfgHeader)
        Me.GroupBoxUserConfig.Controls.Add(Me.LabelUserCfgHeader)
        Me.GroupBoxUserConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxUserConfig.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxUserConfig.Name = "GroupBoxUserConfig"
        Me.GroupBoxUserConfig.Size = New System.Drawing.Size(345, 65)
        Me.GroupBoxUserConfig.TabIndex = 14
        Me.GroupBoxUserConfig.TabStop = False
        Me.GroupBoxUserConfig.Text = "海拔自定义"
        '
        'TextBoxUserCfgZero
        '
        Me.TextBoxUserCfgZero.Location = New System.Drawing.Point(200, 35)
        Me.TextBoxUserCfgZero.Name = "TextBoxUserCfgZero"
        Me.TextBoxUserCfgZero.Size = New System.Drawing.Size(80, 21)
        Me.TextBoxUserCfgZero.TabIndex = 7
        '
        'LabelUserCfgZero
        '
        Me.LabelUserCfgZero.AutoSize = True
        Me.LabelUserCfgZero.Location = New System.Drawing.Point(140, 40)
        Me.LabelUserCfgZero.Name = "LabelUserCfgZero"
        Me.LabelUserCfgZero.Size = New System.Drawing.Size(65, 12)
        Me.LabelUserCfgZero.TabIndex = 6
        Me.LabelUserCfgZero.Text = "中值显示："
        '
        'TextBoxUserCfgFalse
        '
        Me.TextBoxUserCfgFalse.Location = New System.Drawing.Point(70, 35)
        Me.TextBoxUserCfgFalse.Name = "TextBoxUserCfgFalse"
        Me.TextBoxUserCfgFalse.Size = New System.Drawing.Size(70, 21)
        Me.TextBoxUserCfgFalse.TabIndex = 5
        '
        'LabelUserCfgFalse
        '
        Me.LabelUserCfgFalse.AutoSize = True
        Me.LabelUserCfgFalse.Location = New System.Drawing.Point(5, 40)
        Me.LabelUserCfgFalse.Name = "LabelUserCfgFalse"
        Me.LabelUserCfgFalse.Size = New System.Drawing.Size(65, 12)
        Me.LabelUserCfgFalse.TabIndex = 4
        Me.LabelUserCfgFalse.Text = "负值显示："
        '
        'TextBoxUserCfgTrue
        '
        Me.TextBoxUserCfgTrue.Location = New System.Drawing.Point(200, 11)
        Me.TextBoxUserCfgTrue.Name = "TextBoxUserCfgTrue"
        Me.TextBoxUserCfgTrue.Size = New System.Drawing.Size(80, 21)
        Me.TextBoxUserCfgTrue.TabIndex = 3
        '
        'LabelUserCfgTrue
        '
        Me.LabelUserCfgTrue.AutoSize = True
        Me.LabelUserCfgTrue.Location = New System.Drawing.Point(140, 15)
        Me.LabelUserCfgTrue.Name = "LabelUserCfgTrue"
        Me.LabelUserCfgTrue.Size = New System.Drawing.Size(65, 12)
        Me.LabelUserCfgTrue.TabIndex = 2
        Me.LabelUserCfgTrue.Text = "正值显示："
        '
        'TextBoxUserCfgHeader
        '
        Me.TextBoxUserCfgHeader.Location = New System.Drawing.Point(70, 10)
        Me.TextBoxUserCfgHeader.Name = "TextBoxUserCfgHeader"
        Me.TextBoxUserCfgHeader.Size = New System.Drawing.Size(70, 21)
        Me.TextBoxUserCfgHeader.TabIndex = 1
        '
        'LabelUserCfgHeader
        '
        Me.LabelUserCfgHeader.AutoSize = True
        Me.LabelUserCfgHeader.Location = New System.Drawing.Point(5, 15)
        Me.LabelUserCfgHeader.Name = "LabelUserCfgHeader"
        Me.LabelUserCfgHeader.Size = New System.Drawing.Size(65, 12)
        Me.LabelUserCfgHeader.TabIndex = 0
        Me.LabelUserCfgHeader.Text = "自定义头："
        '
        'CheckBoxIsEnable
        '
        Me.CheckBoxIsEnable.AutoSize = True
        Me.CheckBoxIsEnable.Location = New System.Drawing.Point(286, 14)
        Me.CheckBoxIsEnable.Name = "CheckBoxIsEnable"
        Me.CheckBoxIsEnable.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxIsEnable.TabIndex = 8
        Me.CheckBoxIsEnable.Text = "启用"
        Me.CheckBoxIsEnable.UseVisualStyleBackColor = True
        '
        'UserControlUserConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxUserConfig)
        Me.Name = "UserControlUserConfig"
        Me.Size = New System.Drawing.Size(345, 65)
        Me.GroupBoxUserConfig.ResumeLayout(False)
        Me.GroupBoxUserConfig.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxUserConfig As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents TextBoxUserCfgZero As System.Windows.Forms.TextBox
    Friend WithEvents LabelUserCfgZero As System.Windows.Forms.Label
    Friend WithEvents TextBoxUserCfgFalse As System.Windows.Forms.TextBox
    Friend WithEvents LabelUserCfgFalse As System.Windows.Forms.Label
    Friend WithEvents TextBoxUserCfgTrue As System.Windows.Forms.TextBox
    Friend WithEvents LabelUserCfgTrue As System.Windows.Forms.Label
    Friend WithEvents TextBoxUserCfgHeader As System.Windows.Forms.TextBox
    Friend WithEvents LabelUserCfgHeader As System.Windows.Forms.Label
    Friend WithEvents CheckBoxIsEnable As System.Windows.Forms.CheckBox

End Class
