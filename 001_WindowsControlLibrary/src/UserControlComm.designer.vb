<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlComm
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
        Me.GroupBoxMain = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.TextBoxDBPort = New System.Windows.Forms.MaskedTextBox()
        Me.TextBoxCommPort = New System.Windows.Forms.MaskedTextBox()
        Me.ButtonModi = New System.Windows.Forms.Button()
        Me.TextBoxDBPass = New System.Windows.Forms.TextBox()
        Me.LabelDBPass = New System.Windows.Forms.Label()
        Me.TextBoxDBUsername = New System.Windows.Forms.TextBox()
        Me.LabelDBUsername = New System.Windows.Forms.Label()
        Me.LabelDBPort = New System.Windows.Forms.Label()
        Me.TextBoxDBAddr = New System.Windows.Forms.TextBox()
        Me.LabelDbAddr = New System.Windows.Forms.Label()
        Me.LabelCommIP = New System.Windows.Forms.Label()
        Me.TextBoxCommAddr = New System.Windows.Forms.TextBox()
        Me.LabelCommAddr = New System.Windows.Forms.Label()
        Me.GroupBoxMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxMain
        '
        Me.GroupBoxMain.Controls.Add(Me.TextBoxDBPort)
        Me.GroupBoxMain.Controls.Add(Me.TextBoxCommPort)
        Me.GroupBoxMain.Controls.Add(Me.ButtonModi)
        Me.GroupBoxMain.Controls.Add(Me.TextBoxDBPass)
        Me.GroupBoxMain.Controls.Add(Me.LabelDBPass)
        Me.GroupBoxMain.Controls.Add(Me.TextBoxDBUsername)
        Me.GroupBoxMain.Controls.Add(Me.LabelDBUsername)
        Me.GroupBoxMain.Controls.Add(Me.LabelDBPort)
        Me.GroupBoxMain.Controls.Add(Me.TextBoxDBAddr)
        Me.GroupBoxMain.Controls.Add(Me.LabelDbAddr)
        Me.GroupBoxMain.Controls.Add(Me.LabelCommIP)
        Me.GroupBoxMain.Controls.Add(Me.TextBoxCommAddr)
        Me.GroupBoxMain.Controls.Add(Me.LabelCommAddr)
        Me.GroupBoxMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxMain.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxMain.Name = "GroupBoxMain"
        Me.GroupBoxMain.Size = New System.Drawing.Size(210, 193)
        Me.GroupBoxMain.TabIndex = 0
        Me.GroupBoxMain.TabStop = False
        Me.GroupBoxMain.Text = "服务器配置"
        '
        'TextBoxDBPort
        '
        Me.TextBoxDBPort.Location = New System.Drawing.Point(100, 165)
        Me.TextBoxDBPort.Mask = "99999"
        Me.TextBoxDBPort.Name = "TextBoxDBPort"
        Me.TextBoxDBPort.Size = New System.Drawing.Size(39, 21)
        Me.TextBoxDBPort.TabIndex = 13
        Me.TextBoxDBPort.ValidatingType = GetType(Integer)
        '
        'TextBoxCommPort
        '
        Me.TextBoxCommPort.Location = New System.Drawing.Point(100, 45)
        Me.TextBoxCommPort.Mask = "99999"
        Me.TextBoxCommPort.Name = "TextBoxCommPort"
        Me.TextBoxCommPort.Size = New System.Drawing.Size(39, 21)
        Me.TextBoxCommPort.TabIndex = 13
        Me.TextBoxCommPort.ValidatingType = GetType(Integer)
        '
        'ButtonModi
        '
        Me.ButtonModi.Location = New System.Drawing.Point(140, 165)
        Me.ButtonModi.Name = "ButtonModi"
        Me.ButtonModi.Size = New System.Drawing.Size(60, 23)
        Me.ButtonModi.TabIndex = 12
        Me.ButtonModi.Text = "修改"
        Me.ButtonModi.UseVisualStyleBackColor = True
        '
        'TextBoxDBPass
        '
        Me.TextBoxDBPass.Location = New System.Drawing.Point(100, 105)
        Me.TextBoxDBPass.Name = "TextBoxDBPass"
        Me.TextBoxDBPass.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDBPass.TabIndex = 11
        Me.TextBoxDBPass.UseSystemPasswordChar = True
        '
        'LabelDBPass
        '
        Me.LabelDBPass.AutoSize = True
        Me.LabelDBPass.Location = New System.Drawing.Point(5, 110)
        Me.LabelDBPass.Name = "LabelDBPass"
        Me.LabelDBPass.Size = New System.Drawing.Size(77, 12)
        Me.LabelDBPass.TabIndex = 10
        Me.LabelDBPass.Text = "数据库密码："
        '
        'TextBoxDBUsername
        '
        Me.TextBoxDBUsername.Location = New System.Drawing.Point(100, 75)
        Me.TextBoxDBUsername.Name = "TextBoxDBUsername"
        Me.TextBoxDBUsername.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDBUsername.TabIndex = 9
        '
        'LabelDBUsername
        '
        Me.LabelDBUsername.AutoSize = True
        Me.LabelDBUsername.Location = New System.Drawing.Point(5, 80)
        Me.LabelDBUsername.Name = "LabelDBUsername"
        Me.LabelDBUsername.Size = New System.Drawing.Size(89, 12)
        Me.LabelDBUsername.TabIndex = 8
        Me.LabelDBUsername.Text = "数据库用户名："
        '
        'LabelDBPort
        '
        Me.LabelDBPort.AutoSize = True
        Me.LabelDBPort.Location = New System.Drawing.Point(5, 170)
        Me.LabelDBPort.Name = "LabelDBPort"
        Me.LabelDBPort.Size = New System.Drawing.Size(77, 12)
        Me.LabelDBPort.TabIndex = 6
        Me.LabelDBPort.Text = "数据库端口："
        '
        'TextBoxDBAddr
        '
        Me.TextBoxDBAddr.Location = New System.Drawing.Point(100, 135)
        Me.TextBoxDBAddr.Name = "TextBoxDBAddr"
        Me.TextBoxDBAddr.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDBAddr.TabIndex = 5
        '
        'LabelDbAddr
        '
        Me.LabelDbAddr.AutoSize = True
        Me.LabelDbAddr.Location = New System.Drawing.Point(5, 140)
        Me.LabelDbAddr.Name = "LabelDbAddr"
        Me.LabelDbAddr.Size = New System.Drawing.Size(77, 12)
        Me.LabelDbAddr.TabIndex = 4
        Me.LabelDbAddr.Text = "数据库地址："
        '
        'LabelCommIP
        '
        Me.LabelCommIP.AutoSize = True
        Me.LabelCommIP.Location = New System.Drawing.Point(5, 50)
        Me.LabelCommIP.Name = "LabelCommIP"
        Me.LabelCommIP.Size = New System.Drawing.Size(101, 12)
        Me.LabelCommIP.TabIndex = 2
        Me.LabelCommIP.Text = "通讯服务器端口："
        '
        'TextBoxCommAddr
        '
        Me.TextBoxCommAddr.Location = New System.Drawing.Point(100, 15)
        Me.TextBoxCommAddr.Name = "TextBoxCommAddr"
        Me.TextBoxCommAddr.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxCommAddr.TabIndex = 1
        '
        'LabelCommAddr
        '
        Me.LabelCommAddr.AutoSize = True
        Me.LabelCommAddr.Location = New System.Drawing.Point(5, 20)
        Me.LabelCommAddr.Name = "LabelCommAddr"
        Me.LabelCommAddr.Size = New System.Drawing.Size(101, 12)
        Me.LabelCommAddr.TabIndex = 0
        Me.LabelCommAddr.Text = "通讯服务器地址："
        '
        'UserControlComm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxMain)
        Me.Name = "UserControlComm"
        Me.Size = New System.Drawing.Size(210, 193)
        Me.GroupBoxMain.ResumeLayout(False)
        Me.GroupBoxMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxMain As MyControls.YGroupBox
    Friend WithEvents LabelCommAddr As Windows.Forms.Label
    Friend WithEvents TextBoxCommAddr As Windows.Forms.TextBox
    Friend WithEvents LabelCommIP As Windows.Forms.Label
    Friend WithEvents LabelDBPort As Windows.Forms.Label
    Friend WithEvents TextBoxDBAddr As Windows.Forms.TextBox
    Friend WithEvents LabelDbAddr As Windows.Forms.Label
    Friend WithEvents LabelDBUsername As Windows.Forms.Label
    Friend WithEvents TextBoxDBPass As Windows.Forms.TextBox
    Friend WithEvents LabelDBPass As Windows.Forms.Label
    Friend WithEvents TextBoxDBUsername As Windows.Forms.TextBox
    Friend WithEvents ButtonModi As Windows.Forms.Button
    Friend WithEvents TextBoxDBPort As Windows.Forms.MaskedTextBox
    Friend WithEvents TextBoxCommPort As Windows.Forms.MaskedTextBox
End Class
