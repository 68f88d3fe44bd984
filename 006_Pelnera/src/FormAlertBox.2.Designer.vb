Imports WindowsControlLibrary.MyControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAlertBox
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAlertBox))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New YLabel()
        Me.YnButtonListen = New YNButton()
        Me.YnButtonTakePhoto = New YNButton()
        Me.YnButtonCall = New YNButton()
        Me.YnButtonCancelAlert = New YNButton()
        Me.YnButtonCurrentPos = New YNButton()
        Me.SuspendLayout()
        '
        'Timer1
        '
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("宋体", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(424, 59)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "报警点报警"
        '
        'YnButtonListen
        '
        Me.YnButtonListen.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonListen.BackgroundImage = CType(resources.GetObject("YnButtonListen.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonListen.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonListen.FlatAppearance.BorderSize = 0
        Me.YnButtonListen.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonListen.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonListen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonListen.ForeColor = System.Drawing.Color.Black
        Me.YnButtonListen.Location = New System.Drawing.Point(2, 74)
        Me.YnButtonListen.Name = "YnButtonListen"
        Me.YnButtonListen.Size = New System.Drawing.Size(80, 40)
        Me.YnButtonListen.TabIndex = 1
        Me.YnButtonListen.Text = "监听"
        Me.YnButtonListen.UseVisualStyleBackColor = False
        '
        'YnButtonTakePhoto
        '
        Me.YnButtonTakePhoto.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonTakePhoto.BackgroundImage = CType(resources.GetObject("YnButtonTakePhoto.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonTakePhoto.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonTakePhoto.FlatAppearance.BorderSize = 0
        Me.YnButtonTakePhoto.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonTakePhoto.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonTakePhoto.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonTakePhoto.ForeColor = System.Drawing.Color.Black
        Me.YnButtonTakePhoto.Location = New System.Drawing.Point(82, 74)
        Me.YnButtonTakePhoto.Name = "YnButtonTakePhoto"
        Me.YnButtonTakePhoto.Size = New System.Drawing.Size(80, 40)
        Me.YnButtonTakePhoto.TabIndex = 2
        Me.YnButtonTakePhoto.Text = "拍照"
        Me.YnButtonTakePhoto.UseVisualStyleBackColor = False
        '
        'YnButtonCall
        '
        Me.YnButtonCall.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonCall.BackgroundImage = CType(resources.GetObject("YnButtonCall.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonCall.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonCall.FlatAppearance.BorderSize = 0
        Me.YnButtonCall.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCall.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCall.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonCall.ForeColor = System.Drawing.Color.Black
        Me.YnButtonCall.Location = New System.Drawing.Point(162, 74)
        Me.YnButtonCall.Name = "YnButtonCall"
        Me.YnButtonCall.Size = New System.Drawing.Size(80, 40)
        Me.YnButtonCall.TabIndex = 3
        Me.YnButtonCall.Text = "通话"
        Me.YnButtonCall.UseVisualStyleBackColor = False
        '
        'YnButtonCancelAlert
        '
        Me.YnButtonCancelAlert.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonCancelAlert.BackgroundImage = CType(resources.GetObject("YnButtonCancelAlert.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonCancelAlert.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonCancelAlert.FlatAppearance.BorderSize = 0
        Me.YnButtonCancelAlert.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCancelAlert.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCancelAlert.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonCancelAlert.ForeColor = System.Drawing.Color.Black
        Me.YnButtonCancelAlert.Location = New System.Drawing.Point(242, 74)
        Me.YnButtonCancelAlert.Name = "YnButtonCancelAlert"
        Me.YnButtonCancelAlert.Size = New System.Drawing.Size(80, 40)
        Me.YnButtonCancelAlert.TabIndex = 4
        Me.YnButtonCancelAlert.Text = "取消报警"
        Me.YnButtonCancelAlert.UseVisualStyleBackColor = False
        '
        'YnButtonCurrentPos
        '
        Me.YnButtonCurrentPos.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonCurrentPos.BackgroundImage = CType(resources.GetObject("YnButtonCurrentPos.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonCurrentPos.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonCurrentPos.FlatAppearance.BorderSize = 0
        Me.YnButtonCurrentPos.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCurrentPos.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCurrentPos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonCurrentPos.ForeColor = System.Drawing.Color.Black
        Me.YnButtonCurrentPos.Location = New System.Drawing.Point(322, 74)
        Me.YnButtonCurrentPos.Name = "YnButtonCurrentPos"
        Me.YnButtonCurrentPos.Size = New System.Drawing.Size(80, 40)
        Me.YnButtonCurrentPos.TabIndex = 5
        Me.YnButtonCurrentPos.Text = "当前位置"
        Me.YnButtonCurrentPos.UseVisualStyleBackColor = False
        '
        'FormAlertBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 117)
        Me.ControlBox = False
        Me.Controls.Add(Me.YnButtonCurrentPos)
        Me.Controls.Add(Me.YnButtonCancelAlert)
        Me.Controls.Add(Me.YnButtonCall)
        Me.Controls.Add(Me.YnButtonTakePhoto)
        Me.Controls.Add(Me.YnButtonListen)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormAlertBox"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "报警提示"
        Me.ResumeLayout(False)

    End Sub
End Class
