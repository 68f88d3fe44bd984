<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCenterInfo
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCenterInfo))
        Me.lblCenterName = New WindowsControlLibrary.MyControls.YLabel
        Me.txtCenterName = New System.Windows.Forms.TextBox
        Me.lblCenterAddress = New WindowsControlLibrary.MyControls.YLabel
        Me.txtCenterAddress = New System.Windows.Forms.TextBox
        Me.lblCenterTelephone = New WindowsControlLibrary.MyControls.YLabel
        Me.lblLinkMan = New WindowsControlLibrary.MyControls.YLabel
        Me.lblLinkManPhone = New WindowsControlLibrary.MyControls.YLabel
        Me.txtCenterTelephone = New System.Windows.Forms.TextBox
        Me.txtLinkMan = New System.Windows.Forms.TextBox
        Me.txtLinkManPhone = New System.Windows.Forms.TextBox
        Me.lblLinkManMail = New WindowsControlLibrary.MyControls.YLabel
        Me.lblCenterPhone1 = New WindowsControlLibrary.MyControls.YLabel
        Me.lblCenterPhone2 = New WindowsControlLibrary.MyControls.YLabel
        Me.txtLinkManMail = New System.Windows.Forms.TextBox
        Me.txtCenterPhone1 = New System.Windows.Forms.TextBox
        Me.txtCenterPhone2 = New System.Windows.Forms.TextBox
        Me.ButtonOk = New WindowsControlLibrary.MyControls.YNButton
        Me.YGroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox
        Me.YGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCenterName
        '
        Me.lblCenterName.AutoSize = True
        Me.lblCenterName.Location = New System.Drawing.Point(4, -25)
        Me.lblCenterName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCenterName.Name = "lblCenterName"
        Me.lblCenterName.Size = New System.Drawing.Size(82, 15)
        Me.lblCenterName.TabIndex = 0
        Me.lblCenterName.Text = "中心名称："
        '
        'txtCenterName
        '
        Me.txtCenterName.Location = New System.Drawing.Point(99, -28)
        Me.txtCenterName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtCenterName.Name = "txtCenterName"
        Me.txtCenterName.Size = New System.Drawing.Size(161, 25)
        Me.txtCenterName.TabIndex = 1
        '
        'lblCenterAddress
        '
        Me.lblCenterAddress.AutoSize = True
        Me.lblCenterAddress.Location = New System.Drawing.Point(270, -25)
        Me.lblCenterAddress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCenterAddress.Name = "lblCenterAddress"
        Me.lblCenterAddress.Size = New System.Drawing.Size(82, 15)
        Me.lblCenterAddress.TabIndex = 0
        Me.lblCenterAddress.Text = "中心地址："
        '
        'txtCenterAddress
        '
        Me.txtCenterAddress.Location = New System.Drawing.Point(364, -28)
        Me.txtCenterAddress.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtCenterAddress.Name = "txtCenterAddress"
        Me.txtCenterAddress.Size = New System.Drawing.Size(375, 25)
        Me.txtCenterAddress.TabIndex = 1
        '
        'lblCenterTelephone
        '
        Me.lblCenterTelephone.AutoSize = True
        Me.lblCenterTelephone.Location = New System.Drawing.Point(32, 53)
        Me.lblCenterTelephone.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCenterTelephone.Name = "lblCenterTelephone"
        Me.lblCenterTelephone.Size = New System.Drawing.Size(82, 15)
        Me.lblCenterTelephone.TabIndex = 0
        Me.lblCenterTelephone.Text = "中心电话："
        '
        'lblLinkMan
        '
        Me.lblLinkMan.AutoSize = True
        Me.lblLinkMan.Location = New System.Drawing.Point(32, 104)
        Me.lblLinkMan.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLinkMan.Name = "lblLinkMan"
        Me.lblLinkMan.Size = New System.Drawing.Size(97, 15)
        Me.lblLinkMan.TabIndex = 0
        Me.lblLinkMan.Text = "中心联系人："
        '
        'lblLinkManPhone
        '
        Me.lblLinkManPhone.AutoSize = True
        Me.lblLinkManPhone.Location = New System.Drawing.Point(268, 104)
        Me.lblLinkManPhone.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLinkManPhone.Name = "lblLinkManPhone"
        Me.lblLinkManPhone.Size = New System.Drawing.Size(97, 15)
        Me.lblLinkManPhone.TabIndex = 0
        Me.lblLinkManPhone.Text = "联系人电话："
        '
        'txtCenterTelephone
        '
        Me.txtCenterTelephone.Location = New System.Drawing.Point(127, 49)
        Me.txtCenterTelephone.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtCenterTelephone.Name = "txtCenterTelephone"
        Me.txtCenterTelephone.Size = New System.Drawing.Size(161, 25)
        Me.txtCenterTelephone.TabIndex = 1
        '
        'txtLinkMan
        '
        Me.txtLinkMan.Location = New System.Drawing.Point(127, 100)
        Me.txtLinkMan.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtLinkMan.Name = "txtLinkMan"
        Me.txtLinkMan.Size = New System.Drawing.Size(132, 25)
        Me.txtLinkMan.TabIndex = 1
        '
        'txtLinkManPhone
        '
        Me.txtLinkManPhone.Location = New System.Drawing.Point(370, 100)
        Me.txtLinkManPhone.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtLinkManPhone.Name = "txtLinkManPhone"
        Me.txtLinkManPhone.Size = New System.Drawing.Size(132, 25)
        Me.txtLinkManPhone.TabIndex = 1
        '
        'lblLinkManMail
        '
        Me.lblLinkManMail.AutoSize = True
        Me.lblLinkManMail.Location = New System.Drawing.Point(511, 104)
        Me.lblLinkManMail.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLinkManMail.Name = "lblLinkManMail"
        Me.lblLinkManMail.Size = New System.Drawing.Size(97, 15)
        Me.lblLinkManMail.TabIndex = 0
        Me.lblLinkManMail.Text = "联系人邮件："
        '
        'lblCenterPhone1
        '
        Me.lblCenterPhone1.AutoSize = True
        Me.lblCenterPhone1.Location = New System.Drawing.Point(298, 53)
        Me.lblCenterPhone1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCenterPhone1.Name = "lblCenterPhone1"
        Me.lblCenterPhone1.Size = New System.Drawing.Size(90, 15)
        Me.lblCenterPhone1.TabIndex = 0
        Me.lblCenterPhone1.Text = "中心电话1："
        '
        'lblCenterPhone2
        '
        Me.lblCenterPhone2.AutoSize = True
        Me.lblCenterPhone2.Location = New System.Drawing.Point(531, 53)
        Me.lblCenterPhone2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCenterPhone2.Name = "lblCenterPhone2"
        Me.lblCenterPhone2.Size = New System.Drawing.Size(90, 15)
        Me.lblCenterPhone2.TabIndex = 0
        Me.lblCenterPhone2.Text = "中心电话2："
        '
        'txtLinkManMail
        '
        Me.txtLinkManMail.Location = New System.Drawing.Point(606, 100)
        Me.txtLinkManMail.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtLinkManMail.Name = "txtLinkManMail"
        Me.txtLinkManMail.Size = New System.Drawing.Size(161, 25)
        Me.txtLinkManMail.TabIndex = 1
        '
        'txtCenterPhone1
        '
        Me.txtCenterPhone1.Location = New System.Drawing.Point(392, 49)
        Me.txtCenterPhone1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtCenterPhone1.Name = "txtCenterPhone1"
        Me.txtCenterPhone1.Size = New System.Drawing.Size(132, 25)
        Me.txtCenterPhone1.TabIndex = 1
        '
        'txtCenterPhone2
        '
        Me.txtCenterPhone2.Location = New System.Drawing.Point(635, 49)
        Me.txtCenterPhone2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtCenterPhone2.Name = "txtCenterPhone2"
        Me.txtCenterPhone2.Size = New System.Drawing.Size(132, 25)
        Me.txtCenterPhone2.TabIndex = 1
        '
        'ButtonOk
        '
        Me.ButtonOk.BackColor = System.Drawing.Color.Transparent
        Me.ButtonOk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonOk.FlatAppearance.BorderSize = 0
        Me.ButtonOk.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonOk.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOk.ForeColor = System.Drawing.Color.Black
        Me.ButtonOk.Location = New System.Drawing.Point(305, 197)
        Me.ButtonOk.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(90, 30)
        Me.ButtonOk.TabIndex = 2
        Me.ButtonOk.Text = Global.Pelnera.My.Resources.Resources.strOk
        Me.ButtonOk.UseVisualStyleBackColor = False
        '
        'YGroupBox1
        '
        Me.YGroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox1.BackgroundImage = CType(resources.GetObject("YGroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.YGroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YGroupBox1.Controls.Add(Me.lblCenterTelephone)
        Me.YGroupBox1.Controls.Add(Me.ButtonOk)
        Me.YGroupBox1.Controls.Add(Me.lblCenterName)
        Me.YGroupBox1.Controls.Add(Me.txtCenterPhone2)
        Me.YGroupBox1.Controls.Add(Me.lblCenterAddress)
        Me.YGroupBox1.Controls.Add(Me.txtLinkManPhone)
        Me.YGroupBox1.Controls.Add(Me.lblLinkManMail)
        Me.YGroupBox1.Controls.Add(Me.txtCenterAddress)
        Me.YGroupBox1.Controls.Add(Me.lblLinkMan)
        Me.YGroupBox1.Controls.Add(Me.txtCenterPhone1)
        Me.YGroupBox1.Controls.Add(Me.txtCenterName)
        Me.YGroupBox1.Controls.Add(Me.txtLinkManMail)
        Me.YGroupBox1.Controls.Add(Me.lblCenterPhone1)
        Me.YGroupBox1.Controls.Add(Me.txtLinkMan)
        Me.YGroupBox1.Controls.Add(Me.lblLinkManPhone)
        Me.YGroupBox1.Controls.Add(Me.txtCenterTelephone)
        Me.YGroupBox1.Controls.Add(Me.lblCenterPhone2)
        Me.YGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox1.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.YGroupBox1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.YGroupBox1.Name = "YGroupBox1"
        Me.YGroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.YGroupBox1.Size = New System.Drawing.Size(825, 284)
        Me.YGroupBox1.TabIndex = 3
        Me.YGroupBox1.TabStop = False
        Me.YGroupBox1.Text = "中心注册"
        '
        'FrmCenterInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(825, 284)
        Me.Controls.Add(Me.YGroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmCenterInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "中心注册信息"
        Me.YGroupBox1.ResumeLayout(False)
        Me.YGroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblCenterName As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents txtCenterName As System.Windows.Forms.TextBox
    Friend WithEvents lblCenterAddress As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents txtCenterAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblCenterTelephone As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblLinkMan As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblLinkManPhone As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents txtCenterTelephone As System.Windows.Forms.TextBox
    Friend WithEvents txtLinkMan As System.Windows.Forms.TextBox
    Friend WithEvents txtLinkManPhone As System.Windows.Forms.TextBox
    Friend WithEvents lblLinkManMail As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblCenterPhone1 As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblCenterPhone2 As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents txtLinkManMail As System.Windows.Forms.TextBox
    Friend WithEvents txtCenterPhone1 As System.Windows.Forms.TextBox
    Friend WithEvents txtCenterPhone2 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOk As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YGroupBox1 As WindowsControlLibrary.MyControls.YGroupBox
End Class
