<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlOilSpeedGate
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlOilSpeedGate))
        Me.MaskedTextBoxLowSpeedGate = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxOverspeedGate = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxOilSubGate = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxOilAddGate = New System.Windows.Forms.MaskedTextBox()
        Me.LabelLowSpeedGate = New System.Windows.Forms.Label()
        Me.LabelOverspeedGate = New System.Windows.Forms.Label()
        Me.LabelOilSubGate = New System.Windows.Forms.Label()
        Me.LabelOilAddGate = New System.Windows.Forms.Label()
        Me.YGroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.YGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MaskedTextBoxLowSpeedGate
        '
        Me.MaskedTextBoxLowSpeedGate.Location = New System.Drawing.Point(150, 133)
        Me.MaskedTextBoxLowSpeedGate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaskedTextBoxLowSpeedGate.Mask = "999"
        Me.MaskedTextBoxLowSpeedGate.Name = "MaskedTextBoxLowSpeedGate"
        Me.MaskedTextBoxLowSpeedGate.Size = New System.Drawing.Size(65, 25)
        Me.MaskedTextBoxLowSpeedGate.TabIndex = 15
        Me.MaskedTextBoxLowSpeedGate.Text = "10"
        '
        'MaskedTextBoxOverspeedGate
        '
        Me.MaskedTextBoxOverspeedGate.Location = New System.Drawing.Point(150, 95)
        Me.MaskedTextBoxOverspeedGate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaskedTextBoxOverspeedGate.Mask = "999"
        Me.MaskedTextBoxOverspeedGate.Name = "MaskedTextBoxOverspeedGate"
        Me.MaskedTextBoxOverspeedGate.Size = New System.Drawing.Size(65, 25)
        Me.MaskedTextBoxOverspeedGate.TabIndex = 14
        Me.MaskedTextBoxOverspeedGate.Text = "80"
        '
        'MaskedTextBoxOilSubGate
        '
        Me.MaskedTextBoxOilSubGate.Location = New System.Drawing.Point(150, 58)
        Me.MaskedTextBoxOilSubGate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaskedTextBoxOilSubGate.Mask = "99"
        Me.MaskedTextBoxOilSubGate.Name = "MaskedTextBoxOilSubGate"
        Me.MaskedTextBoxOilSubGate.Size = New System.Drawing.Size(65, 25)
        Me.MaskedTextBoxOilSubGate.TabIndex = 13
        Me.MaskedTextBoxOilSubGate.Text = "10"
        '
        'MaskedTextBoxOilAddGate
        '
        Me.MaskedTextBoxOilAddGate.Location = New System.Drawing.Point(150, 20)
        Me.MaskedTextBoxOilAddGate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaskedTextBoxOilAddGate.Mask = "99"
        Me.MaskedTextBoxOilAddGate.Name = "MaskedTextBoxOilAddGate"
        Me.MaskedTextBoxOilAddGate.Size = New System.Drawing.Size(65, 25)
        Me.MaskedTextBoxOilAddGate.TabIndex = 12
        Me.MaskedTextBoxOilAddGate.Text = "10"
        '
        'LabelLowSpeedGate
        '
        Me.LabelLowSpeedGate.AutoSize = True
        Me.LabelLowSpeedGate.Location = New System.Drawing.Point(10, 133)
        Me.LabelLowSpeedGate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelLowSpeedGate.Name = "LabelLowSpeedGate"
        Me.LabelLowSpeedGate.Size = New System.Drawing.Size(113, 15)
        Me.LabelLowSpeedGate.TabIndex = 11
        Me.LabelLowSpeedGate.Text = "怠速值(时速)："
        '
        'LabelOverspeedGate
        '
        Me.LabelOverspeedGate.AutoSize = True
        Me.LabelOverspeedGate.Location = New System.Drawing.Point(10, 95)
        Me.LabelOverspeedGate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelOverspeedGate.Name = "LabelOverspeedGate"
        Me.LabelOverspeedGate.Size = New System.Drawing.Size(113, 15)
        Me.LabelOverspeedGate.TabIndex = 10
        Me.LabelOverspeedGate.Text = "超速值(时速)："
        '
        'LabelOilSubGate
        '
        Me.LabelOilSubGate.AutoSize = True
        Me.LabelOilSubGate.Location = New System.Drawing.Point(10, 58)
        Me.LabelOilSubGate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelOilSubGate.Name = "LabelOilSubGate"
        Me.LabelOilSubGate.Size = New System.Drawing.Size(136, 15)
        Me.LabelOilSubGate.TabIndex = 9
        Me.LabelOilSubGate.Text = "油耗减少阀值(%)："
        '
        'LabelOilAddGate
        '
        Me.LabelOilAddGate.AutoSize = True
        Me.LabelOilAddGate.Location = New System.Drawing.Point(10, 20)
        Me.LabelOilAddGate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelOilAddGate.Name = "LabelOilAddGate"
        Me.LabelOilAddGate.Size = New System.Drawing.Size(121, 15)
        Me.LabelOilAddGate.TabIndex = 8
        Me.LabelOilAddGate.Text = "油耗增阀值(%)："
        '
        'YGroupBox1
        '
        Me.YGroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox1.BackgroundImage = CType(resources.GetObject("YGroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.YGroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YGroupBox1.Controls.Add(Me.LabelOilAddGate)
        Me.YGroupBox1.Controls.Add(Me.MaskedTextBoxLowSpeedGate)
        Me.YGroupBox1.Controls.Add(Me.LabelOilSubGate)
        Me.YGroupBox1.Controls.Add(Me.MaskedTextBoxOverspeedGate)
        Me.YGroupBox1.Controls.Add(Me.LabelOverspeedGate)
        Me.YGroupBox1.Controls.Add(Me.MaskedTextBoxOilSubGate)
        Me.YGroupBox1.Controls.Add(Me.LabelLowSpeedGate)
        Me.YGroupBox1.Controls.Add(Me.MaskedTextBoxOilAddGate)
        Me.YGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.YGroupBox1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.YGroupBox1.Name = "YGroupBox1"
        Me.YGroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.YGroupBox1.Size = New System.Drawing.Size(224, 175)
        Me.YGroupBox1.TabIndex = 16
        Me.YGroupBox1.TabStop = False
        '
        'UserControlOilSpeedGate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.YGroupBox1)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "UserControlOilSpeedGate"
        Me.Size = New System.Drawing.Size(224, 175)
        Me.YGroupBox1.ResumeLayout(False)
        Me.YGroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MaskedTextBoxLowSpeedGate As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxOverspeedGate As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxOilSubGate As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxOilAddGate As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabelLowSpeedGate As System.Windows.Forms.Label
    Friend WithEvents LabelOverspeedGate As System.Windows.Forms.Label
    Friend WithEvents LabelOilSubGate As System.Windows.Forms.Label
    Friend WithEvents LabelOilAddGate As System.Windows.Forms.Label
    Friend WithEvents YGroupBox1 As MyControls.YGroupBox

End Class
