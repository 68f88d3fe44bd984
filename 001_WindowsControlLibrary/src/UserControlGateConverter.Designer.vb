<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlGateConverter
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
        Me.GroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ButtonModify = New System.Windows.Forms.Button()
        Me.MaskedTextBoxTransPort = New System.Windows.Forms.MaskedTextBox()
        Me.LabelTransPort = New System.Windows.Forms.Label()
        Me.TextBoxTransIp = New System.Windows.Forms.TextBox()
        Me.LabelTransIp = New System.Windows.Forms.Label()
        Me.MaskedTextBoxTmTransPort = New System.Windows.Forms.MaskedTextBox()
        Me.LabelTmTransPort = New System.Windows.Forms.Label()
        Me.TextBoxTMTransIp = New System.Windows.Forms.TextBox()
        Me.LabelTmTransIp = New System.Windows.Forms.Label()
        Me.MaskedTextBoxListenPort = New System.Windows.Forms.MaskedTextBox()
        Me.LabelListenPort = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonModify)
        Me.GroupBox1.Controls.Add(Me.MaskedTextBoxTransPort)
        Me.GroupBox1.Controls.Add(Me.LabelTransPort)
        Me.GroupBox1.Controls.Add(Me.TextBoxTransIp)
        Me.GroupBox1.Controls.Add(Me.LabelTransIp)
        Me.GroupBox1.Controls.Add(Me.MaskedTextBoxTmTransPort)
        Me.GroupBox1.Controls.Add(Me.LabelTmTransPort)
        Me.GroupBox1.Controls.Add(Me.TextBoxTMTransIp)
        Me.GroupBox1.Controls.Add(Me.LabelTmTransIp)
        Me.GroupBox1.Controls.Add(Me.MaskedTextBoxListenPort)
        Me.GroupBox1.Controls.Add(Me.LabelListenPort)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(254, 212)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'ButtonModify
        '
        Me.ButtonModify.Location = New System.Drawing.Point(120, 177)
        Me.ButtonModify.Name = "ButtonModify"
        Me.ButtonModify.Size = New System.Drawing.Size(100, 30)
        Me.ButtonModify.TabIndex = 10
        Me.ButtonModify.Text = "修改"
        Me.ButtonModify.UseVisualStyleBackColor = True
        '
        'MaskedTextBoxTransPort
        '
        Me.MaskedTextBoxTransPort.Location = New System.Drawing.Point(120, 145)
        Me.MaskedTextBoxTransPort.Mask = "99999"
        Me.MaskedTextBoxTransPort.Name = "MaskedTextBoxTransPort"
        Me.MaskedTextBoxTransPort.Size = New System.Drawing.Size(55, 25)
        Me.MaskedTextBoxTransPort.TabIndex = 9
        Me.MaskedTextBoxTransPort.Text = "7777"
        Me.MaskedTextBoxTransPort.ValidatingType = GetType(Integer)
        '
        'LabelTransPort
        '
        Me.LabelTransPort.AutoSize = True
        Me.LabelTransPort.Location = New System.Drawing.Point(5, 145)
        Me.LabelTransPort.Name = "LabelTransPort"
        Me.LabelTransPort.Size = New System.Drawing.Size(75, 15)
        Me.LabelTransPort.TabIndex = 8
        Me.LabelTransPort.Text = "转发端口:"
        '
        'TextBoxTransIp
        '
        Me.TextBoxTransIp.Location = New System.Drawing.Point(120, 115)
        Me.TextBoxTransIp.Name = "TextBoxTransIp"
        Me.TextBoxTransIp.Size = New System.Drawing.Size(128, 25)
        Me.TextBoxTransIp.TabIndex = 7
        Me.TextBoxTransIp.Text = "127.0.0.1"
        '
        'LabelTransIp
        '
        Me.LabelTransIp.AutoSize = True
        Me.LabelTransIp.Location = New System.Drawing.Point(5, 115)
        Me.LabelTransIp.Name = "LabelTransIp"
        Me.LabelTransIp.Size = New System.Drawing.Size(68, 15)
        Me.LabelTransIp.TabIndex = 6
        Me.LabelTransIp.Text = "转发IP："
        '
        'MaskedTextBoxTmTransPort
        '
        Me.MaskedTextBoxTmTransPort.Location = New System.Drawing.Point(120, 85)
        Me.MaskedTextBoxTmTransPort.Mask = "99999"
        Me.MaskedTextBoxTmTransPort.Name = "MaskedTextBoxTmTransPort"
        Me.MaskedTextBoxTmTransPort.Size = New System.Drawing.Size(55, 25)
        Me.MaskedTextBoxTmTransPort.TabIndex = 5
        Me.MaskedTextBoxTmTransPort.Text = "6666"
        Me.MaskedTextBoxTmTransPort.ValidatingType = GetType(Integer)
        '
        'LabelTmTransPort
        '
        Me.LabelTmTransPort.AutoSize = True
        Me.LabelTmTransPort.Location = New System.Drawing.Point(5, 85)
        Me.LabelTmTransPort.Name = "LabelTmTransPort"
        Me.LabelTmTransPort.Size = New System.Drawing.Size(112, 15)
        Me.LabelTmTransPort.TabIndex = 4
        Me.LabelTmTransPort.Text = "透明转发端口："
        '
        'TextBoxTMTransIp
        '
        Me.TextBoxTMTransIp.Location = New System.Drawing.Point(120, 55)
        Me.TextBoxTMTransIp.Name = "TextBoxTMTransIp"
        Me.TextBoxTMTransIp.Size = New System.Drawing.Size(128, 25)
        Me.TextBoxTMTransIp.TabIndex = 3
        Me.TextBoxTMTransIp.Text = "127.0.0.1"
        '
        'LabelTmTransIp
        '
        Me.LabelTmTransIp.AutoSize = True
        Me.LabelTmTransIp.Location = New System.Drawing.Point(5, 55)
        Me.LabelTmTransIp.Name = "LabelTmTransIp"
        Me.LabelTmTransIp.Size = New System.Drawing.Size(98, 15)
        Me.LabelTmTransIp.TabIndex = 2
        Me.LabelTmTransIp.Text = "透明转发IP："
        '
        'MaskedTextBoxListenPort
        '
        Me.MaskedTextBoxListenPort.Location = New System.Drawing.Point(120, 25)
        Me.MaskedTextBoxListenPort.Mask = "99999"
        Me.MaskedTextBoxListenPort.Name = "MaskedTextBoxListenPort"
        Me.MaskedTextBoxListenPort.Size = New System.Drawing.Size(55, 25)
        Me.MaskedTextBoxListenPort.TabIndex = 1
        Me.MaskedTextBoxListenPort.Text = "8888"
        Me.MaskedTextBoxListenPort.ValidatingType = GetType(Integer)
        '
        'LabelListenPort
        '
        Me.LabelListenPort.AutoSize = True
        Me.LabelListenPort.Location = New System.Drawing.Point(5, 25)
        Me.LabelListenPort.Name = "LabelListenPort"
        Me.LabelListenPort.Size = New System.Drawing.Size(75, 15)
        Me.LabelListenPort.TabIndex = 0
        Me.LabelListenPort.Text = "监听端口:"
        '
        'UserControlGateConverter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "UserControlGateConverter"
        Me.Size = New System.Drawing.Size(254, 212)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As MyControls.YGroupBox
    Friend WithEvents ButtonModify As Button
    Friend WithEvents MaskedTextBoxTransPort As MaskedTextBox
    Friend WithEvents LabelTransPort As Label
    Friend WithEvents TextBoxTransIp As TextBox
    Friend WithEvents LabelTransIp As Label
    Friend WithEvents MaskedTextBoxTmTransPort As MaskedTextBox
    Friend WithEvents LabelTmTransPort As Label
    Friend WithEvents TextBoxTMTransIp As TextBox
    Friend WithEvents LabelTmTransIp As Label
    Friend WithEvents MaskedTextBoxListenPort As MaskedTextBox
    Friend WithEvents LabelListenPort As Label
End Class
