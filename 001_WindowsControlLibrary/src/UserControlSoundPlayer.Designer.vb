<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlSoundPlayer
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
        Me.GroupBoxSoundPlayer = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBoxAlertSound = New System.Windows.Forms.ComboBox()
        Me.LabelAlertType = New System.Windows.Forms.Label()
        Me.ComboBoxAlertType = New System.Windows.Forms.ComboBox()
        Me.ButtonPlay = New System.Windows.Forms.Button()
        Me.OpenFileDialogSound = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBoxSoundPlayer.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxSoundPlayer
        '
        Me.GroupBoxSoundPlayer.Controls.Add(Me.Label1)
        Me.GroupBoxSoundPlayer.Controls.Add(Me.ComboBoxAlertSound)
        Me.GroupBoxSoundPlayer.Controls.Add(Me.LabelAlertType)
        Me.GroupBoxSoundPlayer.Controls.Add(Me.ComboBoxAlertType)
        Me.GroupBoxSoundPlayer.Controls.Add(Me.ButtonPlay)
        Me.GroupBoxSoundPlayer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxSoundPlayer.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxSoundPlayer.Name = "GroupBoxSoundPlayer"
        Me.GroupBoxSoundPlayer.Size = New System.Drawing.Size(362, 36)
        Me.GroupBoxSoundPlayer.TabIndex = 0
        Me.GroupBoxSoundPlayer.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(174, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "声音："
        '
        'ComboBoxAlertSound
        '
        Me.ComboBoxAlertSound.FormattingEnabled = True
        Me.ComboBoxAlertSound.Location = New System.Drawing.Point(214, 10)
        Me.ComboBoxAlertSound.Name = "ComboBoxAlertSound"
        Me.ComboBoxAlertSound.Size = New System.Drawing.Size(121, 20)
        Me.ComboBoxAlertSound.TabIndex = 7
        '
        'LabelAlertType
        '
        Me.LabelAlertType.AutoSize = True
        Me.LabelAlertType.Location = New System.Drawing.Point(3, 13)
        Me.LabelAlertType.Name = "LabelAlertType"
        Me.LabelAlertType.Size = New System.Drawing.Size(65, 12)
        Me.LabelAlertType.TabIndex = 6
        Me.LabelAlertType.Text = "报警类型："
        '
        'ComboBoxAlertType
        '
        Me.ComboBoxAlertType.FormattingEnabled = True
        Me.ComboBoxAlertType.Location = New System.Drawing.Point(68, 10)
        Me.ComboBoxAlertType.Name = "ComboBoxAlertType"
        Me.ComboBoxAlertType.Size = New System.Drawing.Size(103, 20)
        Me.ComboBoxAlertType.TabIndex = 5
        '
        'ButtonPlay
        '
        Me.ButtonPlay.BackgroundImage = My.Resources.Resources.play
        Me.ButtonPlay.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonPlay.Location = New System.Drawing.Point(336, 9)
        Me.ButtonPlay.Name = "ButtonPlay"
        Me.ButtonPlay.Size = New System.Drawing.Size(24, 24)
        Me.ButtonPlay.TabIndex = 3
        Me.ButtonPlay.Text = ChrW(&HF075)
        Me.ButtonPlay.UseVisualStyleBackColor = True
        '
        'OpenFileDialogSound
        '
        Me.OpenFileDialogSound.FileName = "OpenFileDialog1"
        '
        'UserControlSoundPlayer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxSoundPlayer)
        Me.Name = "UserControlSoundPlayer"
        Me.Size = New System.Drawing.Size(362, 36)
        Me.GroupBoxSoundPlayer.ResumeLayout(False)
        Me.GroupBoxSoundPlayer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBoxSoundPlayer As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents ButtonPlay As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialogSound As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxAlertSound As System.Windows.Forms.ComboBox
    Friend WithEvents LabelAlertType As System.Windows.Forms.Label
    Friend WithEvents ComboBoxAlertType As System.Windows.Forms.ComboBox
End Class
