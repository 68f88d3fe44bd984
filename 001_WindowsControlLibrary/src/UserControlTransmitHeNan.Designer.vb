<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlTransmitHeNan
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBoxMain = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.TextBoxClientPass = New System.Windows.Forms.TextBox()
        Me.LabelClientPass = New System.Windows.Forms.Label()
        Me.LabelClientID = New System.Windows.Forms.Label()
        Me.LabelLocalServerPort = New System.Windows.Forms.Label()
        Me.LabelRemoteServerPort = New System.Windows.Forms.Label()
        Me.TextBoxRemoteServerIP = New System.Windows.Forms.TextBox()
        Me.LabelRemoteServerIP = New System.Windows.Forms.Label()
        Me.MaskedTextBoxLocalServerPort = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxRemoteServerTCP1 = New System.Windows.Forms.MaskedTextBox()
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
        Me.LabelConnCode = New System.Windows.Forms.Label()
        Me.MaskedTextBoxConnCode = New System.Windows.Forms.MaskedTextBox()
        Me.TextBoxClientID = New System.Windows.Forms.MaskedTextBox()
        Me.GroupBoxMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxMain
        '
        Me.GroupBoxMain.Controls.Add(Me.TextBoxClientID)
        Me.GroupBoxMain.Controls.Add(Me.MaskedTextBoxConnCode)
        Me.GroupBoxMain.Controls.Add(Me.LabelConnCode)
        Me.GroupBoxMain.Controls.Add(Me.TextBoxClientPass)
        Me.GroupBoxMain.Controls.Add(Me.LabelClientPass)
        Me.GroupBoxMain.Controls.Add(Me.LabelClientID)
        Me.GroupBoxMain.Controls.Add(Me.LabelLocalServerPort)
        Me.GroupBoxMain.Controls.Add(Me.LabelRemoteServerPort)
        Me.GroupBoxMain.Controls.Add(Me.TextBoxRemoteServerIP)
        Me.GroupBoxMain.Controls.Add(Me.LabelRemoteServerIP)
        Me.GroupBoxMain.Controls.Add(Me.MaskedTextBoxLocalServerPort)
        Me.GroupBoxMain.Controls.Add(Me.MaskedTextBoxRemoteServerTCP1)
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
        Me.GroupBoxMain.Size = New System.Drawing.Size(209, 413)
        Me.GroupBoxMain.TabIndex = 0
        Me.GroupBoxMain.TabStop = False
        Me.GroupBoxMain.Text = "服务器配置"
        '
        'TextBoxClientPass
        '
        Me.TextBoxClientPass.Location = New System.Drawing.Point(100, 345)
        Me.TextBoxClientPass.Name = "TextBoxClientPass"
        Me.TextBoxClientPass.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxClientPass.TabIndex = 21
        Me.TextBoxClientPass.UseSystemPasswordChar = True
        '
        'LabelClientPass
        '
        Me.LabelClientPass.AutoSize = True
        Me.LabelClientPass.Location = New System.Drawing.Point(5, 355)
        Me.LabelClientPass.Name = "LabelClientPass"
        Me.LabelClientPass.Size = New System.Drawing.Size(41, 12)
        Me.LabelClientPass.TabIndex = 20
        Me.LabelClientPass.Text = "密码："
        '
        'LabelClientID
        '
        Me.LabelClientID.AutoSize = True
        Me.LabelClientID.Location = New System.Drawing.Point(5, 325)
        Me.LabelClientID.Name = "LabelClientID"
        Me.LabelClientID.Size = New System.Drawing.Size(65, 12)
        Me.LabelClientID.TabIndex = 18
        Me.LabelClientID.Text = "用户编号："
        '
        'LabelLocalServerPort
        '
        Me.LabelLocalServerPort.AutoSize = True
        Me.LabelLocalServerPort.Location = New System.Drawing.Point(5, 260)
        Me.LabelLocalServerPort.Name = "LabelLocalServerPort"
        Me.LabelLocalServerPort.Size = New System.Drawing.Size(83, 12)
        Me.LabelLocalServerPort.TabIndex = 17
        Me.LabelLocalServerPort.Text = "本地服务端口:"
        '
        'LabelRemoteServerPort
        '
        Me.LabelRemoteServerPort.AutoSize = True
        Me.LabelRemoteServerPort.Location = New System.Drawing.Point(5, 230)
        Me.LabelRemoteServerPort.Name = "LabelRemoteServerPort"
        Me.LabelRemoteServerPort.Size = New System.Drawing.Size(59, 12)
        Me.LabelRemoteServerPort.TabIndex = 16
        Me.LabelRemoteServerPort.Text = "上级端口:"
        '
        'TextBoxRemoteServerIP
        '
        Me.TextBoxRemoteServerIP.Location = New System.Drawing.Point(100, 195)
        Me.TextBoxRemoteServerIP.Name = "TextBoxRemoteServerIP"
        Me.TextBoxRemoteServerIP.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxRemoteServerIP.TabIndex = 15
        '
        'LabelRemoteServerIP
        '
        Me.LabelRemoteServerIP.AutoSize = True
        Me.LabelRemoteServerIP.Location = New System.Drawing.Point(5, 200)
        Me.LabelRemoteServerIP.Name = "LabelRemoteServerIP"
        Me.LabelRemoteServerIP.Size = New System.Drawing.Size(53, 12)
        Me.LabelRemoteServerIP.TabIndex = 14
        Me.LabelRemoteServerIP.Text = "上级IP："
        '
        'MaskedTextBoxLocalServerPort
        '
        Me.MaskedTextBoxLocalServerPort.Location = New System.Drawing.Point(100, 255)
        Me.MaskedTextBoxLocalServerPort.Mask = "99999"
        Me.MaskedTextBoxLocalServerPort.Name = "MaskedTextBoxLocalServerPort"
        Me.MaskedTextBoxLocalServerPort.Size = New System.Drawing.Size(39, 21)
        Me.MaskedTextBoxLocalServerPort.TabIndex = 13
        Me.MaskedTextBoxLocalServerPort.ValidatingType = GetType(Integer)
        '
        'MaskedTextBoxRemoteServerTCP1
        '
        Me.MaskedTextBoxRemoteServerTCP1.Location = New System.Drawing.Point(100, 225)
        Me.MaskedTextBoxRemoteServerTCP1.Mask = "99999"
        Me.MaskedTextBoxRemoteServerTCP1.Name = "MaskedTextBoxRemoteServerTCP1"
        Me.MaskedTextBoxRemoteServerTCP1.Size = New System.Drawing.Size(39, 21)
        Me.MaskedTextBoxRemoteServerTCP1.TabIndex = 13
        Me.MaskedTextBoxRemoteServerTCP1.ValidatingType = GetType(Integer)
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
        Me.ButtonModi.Location = New System.Drawing.Point(5, 385)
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
        'LabelConnCode
        '
        Me.LabelConnCode.AutoSize = True
        Me.LabelConnCode.Location = New System.Drawing.Point(5, 290)
        Me.LabelConnCode.Name = "LabelConnCode"
        Me.LabelConnCode.Size = New System.Drawing.Size(53, 12)
        Me.LabelConnCode.TabIndex = 22
        Me.LabelConnCode.Text = "接入码："
        '
        'MaskedTextBoxConnCode
        '
        Me.MaskedTextBoxConnCode.Location = New System.Drawing.Point(100, 285)
        Me.MaskedTextBoxConnCode.Mask = "99999999"
        Me.MaskedTextBoxConnCode.Name = "MaskedTextBoxConnCode"
        Me.MaskedTextBoxConnCode.Size = New System.Drawing.Size(60, 21)
        Me.MaskedTextBoxConnCode.TabIndex = 23
        '
        'TextBoxClientID
        '
        Me.TextBoxClientID.Location = New System.Drawing.Point(100, 313)
        Me.TextBoxClientID.Mask = "99999999"
        Me.TextBoxClientID.Name = "TextBoxClientID"
        Me.TextBoxClientID.Size = New System.Drawing.Size(60, 21)
        Me.TextBoxClientID.TabIndex = 24
        '
        'UserControlTransmitHeNan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxMain)
        Me.Name = "UserControlTransmitHeNan"
        Me.Size = New System.Drawing.Size(209, 413)
        Me.GroupBoxMain.ResumeLayout(False)
        Me.GroupBoxMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxMain As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents LabelCommAddr As System.Windows.Forms.Label
    Friend WithEvents TextBoxCommAddr As System.Windows.Forms.TextBox
    Friend WithEvents LabelCommIP As System.Windows.Forms.Label
    Friend WithEvents LabelDBPort As System.Windows.Forms.Label
    Friend WithEvents TextBoxDBAddr As System.Windows.Forms.TextBox
    Friend WithEvents LabelDbAddr As System.Windows.Forms.Label
    Friend WithEvents LabelDBUsername As System.Windows.Forms.Label
    Friend WithEvents TextBoxDBPass As System.Windows.Forms.TextBox
    Friend WithEvents LabelDBPass As System.Windows.Forms.Label
    Friend WithEvents TextBoxDBUsername As System.Windows.Forms.TextBox
    Friend WithEvents ButtonModi As System.Windows.Forms.Button
    Friend WithEvents TextBoxDBPort As System.Windows.Forms.MaskedTextBox
    Friend WithEvents TextBoxCommPort As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabelLocalServerPort As System.Windows.Forms.Label
    Friend WithEvents LabelRemoteServerPort As System.Windows.Forms.Label
    Friend WithEvents TextBoxRemoteServerIP As System.Windows.Forms.TextBox
    Friend WithEvents LabelRemoteServerIP As System.Windows.Forms.Label
    Friend WithEvents MaskedTextBoxLocalServerPort As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxRemoteServerTCP1 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents TextBoxClientPass As System.Windows.Forms.TextBox
    Friend WithEvents LabelClientPass As System.Windows.Forms.Label
    Friend WithEvents LabelClientID As System.Windows.Forms.Label
    Friend WithEvents TextBoxClientID As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxConnCode As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabelConnCode As System.Windows.Forms.Label

End Class
