<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlTransmit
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
        Me.GroupBoxMain = New WindowsControlLibrary.MyControls.YGroupBox
        Me.TextBoxClientPass = New System.Windows.Forms.TextBox
        Me.LabelClientPass = New System.Windows.Forms.Label
        Me.TextBoxClientID = New System.Windows.Forms.TextBox
        Me.LabelClientID = New System.Windows.Forms.Label
        Me.LabelTransMitServerTCP2 = New System.Windows.Forms.Label
        Me.LabelTransmitServerTcp1 = New System.Windows.Forms.Label
        Me.TextBoxTransmitServerIP = New System.Windows.Forms.TextBox
        Me.LabelTransmitServerIP = New System.Windows.Forms.Label
        Me.MaskedTextBoxTransmitServerTCP2 = New System.Windows.Forms.MaskedTextBox
        Me.MaskedTextBoxTransmitServerTCP1 = New System.Windows.Forms.MaskedTextBox
        Me.TextBoxDBPort = New System.Windows.Forms.MaskedTextBox
        Me.TextBoxCommPort = New System.Windows.Forms.MaskedTextBox
        Me.ButtonModi = New System.Windows.Forms.Button
        Me.TextBoxDBPass = New System.Windows.Forms.TextBox
        Me.LabelDBPass = New System.Windows.Forms.Label
        Me.TextBoxDBUsername = New System.Windows.Forms.TextBox
        Me.LabelDBUsername = New System.Windows.Forms.Label
        Me.LabelDBPort = New System.Windows.Forms.Label
        Me.TextBoxDBAddr = New System.Windows.Forms.TextBox
        Me.LabelDbAddr = New System.Windows.Forms.Label
        Me.LabelCommIP = New System.Windows.Forms.Label
        Me.TextBoxCommAddr = New System.Windows.Forms.TextBox
        Me.LabelCommAddr = New System.Windows.Forms.Label
        Me.GroupBoxMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxMain
        '
        Me.GroupBoxMain.Controls.Add(Me.TextBoxClientPass)
        Me.GroupBoxMain.Controls.Add(Me.LabelClientPass)
        Me.GroupBoxMain.Controls.Add(Me.TextBoxClientID)
        Me.GroupBoxMain.Controls.Add(Me.LabelClientID)
        Me.GroupBoxMain.Controls.Add(Me.LabelTransMitServerTCP2)
        Me.GroupBoxMain.Controls.Add(Me.LabelTransmitServerTcp1)
        Me.GroupBoxMain.Controls.Add(Me.TextBoxTransmitServerIP)
        Me.GroupBoxMain.Controls.Add(Me.LabelTransmitServerIP)
        Me.GroupBoxMain.Controls.Add(Me.MaskedTextBoxTransmitServerTCP2)
        Me.GroupBoxMain.Controls.Add(Me.MaskedTextBoxTransmitServerTCP1)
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
        Me.GroupBoxMain.Size = New System.Drawing.Size(209, 384)
        Me.GroupBoxMain.TabIndex = 0
        Me.GroupBoxMain.TabStop = False
        Me.GroupBoxMain.Text = "服务器配置"
        '
        'TextBoxClientPass
        '
        Me.TextBoxClientPass.Location = New System.Drawing.Point(100, 315)
        Me.TextBoxClientPass.Name = "TextBoxClientPass"
        Me.TextBoxClientPass.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxClientPass.TabIndex = 21
        Me.TextBoxClientPass.UseSystemPasswordChar = True
        '
        'LabelClientPass
        '
        Me.LabelClientPass.AutoSize = True
        Me.LabelClientPass.Location = New System.Drawing.Point(5, 320)
        Me.LabelClientPass.Name = "LabelClientPass"
        Me.LabelClientPass.Size = New System.Drawing.Size(77, 12)
        Me.LabelClientPass.TabIndex = 20
        Me.LabelClientPass.Text = "工作站密码："
        '
        'TextBoxClientID
        '
        Me.TextBoxClientID.Location = New System.Drawing.Point(100, 285)
        Me.TextBoxClientID.Name = "TextBoxClientID"
        Me.TextBoxClientID.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxClientID.TabIndex = 19
        '
        'LabelClientID
        '
        Me.LabelClientID.AutoSize = True
        Me.LabelClientID.Location = New System.Drawing.Point(5, 290)
        Me.LabelClientID.Name = "LabelClientID"
        Me.LabelClientID.Size = New System.Drawing.Size(65, 12)
        Me.LabelClientID.TabIndex = 18
        Me.LabelClientID.Text = "工作站ID："
        '
        'LabelTransMitServerTCP2
        '
        Me.LabelTransMitServerTCP2.AutoSize = True
        Me.LabelTransMitServerTCP2.Location = New System.Drawing.Point(5, 260)
        Me.LabelTransMitServerTCP2.Name = "LabelTransMitServerTCP2"
        Me.LabelTransMitServerTCP2.Size = New System.Drawing.Size(95, 12)
        Me.LabelTransMitServerTCP2.TabIndex = 17
        Me.LabelTransMitServerTCP2.Text = "转发服务器TCP2:"
        '
        'LabelTransmitServerTcp1
        '
        Me.LabelTransmitServerTcp1.AutoSize = True
        Me.LabelTransmitServerTcp1.Location = New System.Drawing.Point(5, 230)
        Me.LabelTransmitServerTcp1.Name = "LabelTransmitServerTcp1"
        Me.LabelTransmitServerTcp1.Size = New System.Drawing.Size(95, 12)
        Me.LabelTransmitServerTcp1.TabIndex = 16
        Me.LabelTransmitServerTcp1.Text = "转发服务器TCP1:"
        '
        'TextBoxTransmitServerIP
        '
        Me.TextBoxTransmitServerIP.Location = New System.Drawing.Point(100, 195)
        Me.TextBoxTransmitServerIP.Name = "TextBoxTransmitServerIP"
        Me.TextBoxTransmitServerIP.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxTransmitServerIP.TabIndex = 15
        '
        'LabelTransmitServerIP
        '
        Me.LabelTransmitServerIP.AutoSize = True
        Me.LabelTransmitServerIP.Location = New System.Drawing.Point(5, 200)
        Me.LabelTransmitServerIP.Name = "LabelTransmitServerIP"
        Me.LabelTransmitServerIP.Size = New System.Drawing.Size(89, 12)
        Me.LabelTransmitServerIP.TabIndex = 14
        Me.LabelTransmitServerIP.Text = "转发服务器IP："
        '
        'MaskedTextBoxTransmitServerTCP2
        '
        Me.MaskedTextBoxTransmitServerTCP2.Location = New System.Drawing.Point(100, 255)
        Me.MaskedTextBoxTransmitServerTCP2.Mask = "99999"
        Me.MaskedTextBoxTransmitServerTCP2.Name = "MaskedTextBoxTransmitServerTCP2"
        Me.MaskedTextBoxTransmitServerTCP2.Size = New System.Drawing.Size(39, 21)
        Me.MaskedTextBoxTransmitServerTCP2.TabIndex = 13
        Me.MaskedTextBoxTransmitServerTCP2.ValidatingType = GetType(Integer)
        '
        'MaskedTextBoxTransmitServerTCP1
        '
        Me.MaskedTextBoxTransmitServerTCP1.Location = New System.Drawing.Point(100, 225)
        Me.MaskedTextBoxTransmitServerTCP1.Mask = "99999"
        Me.MaskedTextBoxTransmitServerTCP1.Name = "MaskedTextBoxTransmitServerTCP1"
        Me.MaskedTextBoxTransmitServerTCP1.Size = New System.Drawing.Size(39, 21)
        Me.MaskedTextBoxTransmitServerTCP1.TabIndex = 13
        Me.MaskedTextBoxTransmitServerTCP1.ValidatingType = GetType(Integer)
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
        Me.ButtonModi.Location = New System.Drawing.Point(5, 350)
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
        'UserControlTransmit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxMain)
        Me.Name = "UserControlTransmit"
        Me.Size = New System.Drawing.Size(209, 384)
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
    Friend WithEvents LabelTransMitServerTCP2 As System.Windows.Forms.Label
    Friend WithEvents LabelTransmitServerTcp1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxTransmitServerIP As System.Windows.Forms.TextBox
    Friend WithEvents LabelTransmitServerIP As System.Windows.Forms.Label
    Friend WithEvents MaskedTextBoxTransmitServerTCP2 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxTransmitServerTCP1 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents TextBoxClientPass As System.Windows.Forms.TextBox
    Friend WithEvents LabelClientPass As System.Windows.Forms.Label
    Friend WithEvents TextBoxClientID As System.Windows.Forms.TextBox
    Friend WithEvents LabelClientID As System.Windows.Forms.Label

End Class
