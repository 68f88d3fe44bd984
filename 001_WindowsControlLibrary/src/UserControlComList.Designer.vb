<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlComList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlComList))
        Me.ComboBoxComList = New System.Windows.Forms.ComboBox()
        Me.ButtonOC = New System.Windows.Forms.Button()
        Me.ComboBoxBaudrate = New System.Windows.Forms.ComboBox()
        Me.LabelCom = New System.Windows.Forms.Label()
        Me.LabelBaudrate = New System.Windows.Forms.Label()
        Me.LabelDataBits = New System.Windows.Forms.Label()
        Me.ComboBoxDataBits = New System.Windows.Forms.ComboBox()
        Me.LabelCrcBit = New System.Windows.Forms.Label()
        Me.ComboBoxCrcBit = New System.Windows.Forms.ComboBox()
        Me.LabelStopBit = New System.Windows.Forms.Label()
        Me.ComboBoxStopBit = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.LabelHS = New System.Windows.Forms.Label()
        Me.ComboBoxHs = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBoxComList
        '
        Me.ComboBoxComList.FormattingEnabled = True
        Me.ComboBoxComList.Location = New System.Drawing.Point(69, 20)
        Me.ComboBoxComList.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBoxComList.Name = "ComboBoxComList"
        Me.ComboBoxComList.Size = New System.Drawing.Size(121, 23)
        Me.ComboBoxComList.TabIndex = 0
        '
        'ButtonOC
        '
        Me.ButtonOC.Location = New System.Drawing.Point(115, 201)
        Me.ButtonOC.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonOC.Name = "ButtonOC"
        Me.ButtonOC.Size = New System.Drawing.Size(75, 29)
        Me.ButtonOC.TabIndex = 1
        Me.ButtonOC.Text = "打开"
        Me.ButtonOC.UseVisualStyleBackColor = True
        '
        'ComboBoxBaudrate
        '
        Me.ComboBoxBaudrate.FormattingEnabled = True
        Me.ComboBoxBaudrate.Items.AddRange(New Object() {"9600", "19200", "38400", "57600", "115200"})
        Me.ComboBoxBaudrate.Location = New System.Drawing.Point(69, 50)
        Me.ComboBoxBaudrate.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBoxBaudrate.Name = "ComboBoxBaudrate"
        Me.ComboBoxBaudrate.Size = New System.Drawing.Size(121, 23)
        Me.ComboBoxBaudrate.TabIndex = 2
        Me.ComboBoxBaudrate.Text = "9600"
        '
        'LabelCom
        '
        Me.LabelCom.AutoSize = True
        Me.LabelCom.Location = New System.Drawing.Point(5, 20)
        Me.LabelCom.Name = "LabelCom"
        Me.LabelCom.Size = New System.Drawing.Size(37, 15)
        Me.LabelCom.TabIndex = 3
        Me.LabelCom.Text = "串口"
        '
        'LabelBaudrate
        '
        Me.LabelBaudrate.AutoSize = True
        Me.LabelBaudrate.Location = New System.Drawing.Point(5, 50)
        Me.LabelBaudrate.Name = "LabelBaudrate"
        Me.LabelBaudrate.Size = New System.Drawing.Size(52, 15)
        Me.LabelBaudrate.TabIndex = 4
        Me.LabelBaudrate.Text = "波特率"
        '
        'LabelDataBits
        '
        Me.LabelDataBits.AutoSize = True
        Me.LabelDataBits.Location = New System.Drawing.Point(5, 80)
        Me.LabelDataBits.Name = "LabelDataBits"
        Me.LabelDataBits.Size = New System.Drawing.Size(52, 15)
        Me.LabelDataBits.TabIndex = 5
        Me.LabelDataBits.Text = "数据位"
        '
        'ComboBoxDataBits
        '
        Me.ComboBoxDataBits.FormattingEnabled = True
        Me.ComboBoxDataBits.Items.AddRange(New Object() {"8", "7", "6", "5"})
        Me.ComboBoxDataBits.Location = New System.Drawing.Point(69, 80)
        Me.ComboBoxDataBits.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBoxDataBits.Name = "ComboBoxDataBits"
        Me.ComboBoxDataBits.Size = New System.Drawing.Size(121, 23)
        Me.ComboBoxDataBits.TabIndex = 6
        Me.ComboBoxDataBits.Text = "8"
        '
        'LabelCrcBit
        '
        Me.LabelCrcBit.AutoSize = True
        Me.LabelCrcBit.Location = New System.Drawing.Point(5, 110)
        Me.LabelCrcBit.Name = "LabelCrcBit"
        Me.LabelCrcBit.Size = New System.Drawing.Size(52, 15)
        Me.LabelCrcBit.TabIndex = 7
        Me.LabelCrcBit.Text = "校验位"
        '
        'ComboBoxCrcBit
        '
        Me.ComboBoxCrcBit.FormattingEnabled = True
        Me.ComboBoxCrcBit.Location = New System.Drawing.Point(69, 110)
        Me.ComboBoxCrcBit.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBoxCrcBit.Name = "ComboBoxCrcBit"
        Me.ComboBoxCrcBit.Size = New System.Drawing.Size(121, 23)
        Me.ComboBoxCrcBit.TabIndex = 8
        '
        'LabelStopBit
        '
        Me.LabelStopBit.AutoSize = True
        Me.LabelStopBit.Location = New System.Drawing.Point(5, 140)
        Me.LabelStopBit.Name = "LabelStopBit"
        Me.LabelStopBit.Size = New System.Drawing.Size(52, 15)
        Me.LabelStopBit.TabIndex = 9
        Me.LabelStopBit.Text = "停止位"
        '
        'ComboBoxStopBit
        '
        Me.ComboBoxStopBit.FormattingEnabled = True
        Me.ComboBoxStopBit.Location = New System.Drawing.Point(69, 140)
        Me.ComboBoxStopBit.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBoxStopBit.Name = "ComboBoxStopBit"
        Me.ComboBoxStopBit.Size = New System.Drawing.Size(121, 23)
        Me.ComboBoxStopBit.TabIndex = 10
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBox1.Controls.Add(Me.LabelHS)
        Me.GroupBox1.Controls.Add(Me.ButtonOC)
        Me.GroupBox1.Controls.Add(Me.ComboBoxHs)
        Me.GroupBox1.Controls.Add(Me.LabelBaudrate)
        Me.GroupBox1.Controls.Add(Me.ComboBoxStopBit)
        Me.GroupBox1.Controls.Add(Me.ComboBoxComList)
        Me.GroupBox1.Controls.Add(Me.LabelStopBit)
        Me.GroupBox1.Controls.Add(Me.ComboBoxBaudrate)
        Me.GroupBox1.Controls.Add(Me.ComboBoxCrcBit)
        Me.GroupBox1.Controls.Add(Me.LabelCom)
        Me.GroupBox1.Controls.Add(Me.LabelCrcBit)
        Me.GroupBox1.Controls.Add(Me.LabelDataBits)
        Me.GroupBox1.Controls.Add(Me.ComboBoxDataBits)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(211, 241)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "串口设置"
        '
        'LabelHS
        '
        Me.LabelHS.AutoSize = True
        Me.LabelHS.Location = New System.Drawing.Point(8, 172)
        Me.LabelHS.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelHS.Name = "LabelHS"
        Me.LabelHS.Size = New System.Drawing.Size(37, 15)
        Me.LabelHS.TabIndex = 12
        Me.LabelHS.Text = "握手"
        '
        'ComboBoxHs
        '
        Me.ComboBoxHs.FormattingEnabled = True
        Me.ComboBoxHs.Location = New System.Drawing.Point(69, 172)
        Me.ComboBoxHs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBoxHs.Name = "ComboBoxHs"
        Me.ComboBoxHs.Size = New System.Drawing.Size(121, 23)
        Me.ComboBoxHs.TabIndex = 11
        '
        'UserControlComList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "UserControlComList"
        Me.Size = New System.Drawing.Size(211, 241)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ComboBoxComList As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonOC As System.Windows.Forms.Button
    Friend WithEvents ComboBoxBaudrate As System.Windows.Forms.ComboBox
    Friend WithEvents LabelCom As System.Windows.Forms.Label
    Friend WithEvents LabelBaudrate As System.Windows.Forms.Label
    Friend WithEvents LabelDataBits As System.Windows.Forms.Label
    Friend WithEvents ComboBoxDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents LabelCrcBit As System.Windows.Forms.Label
    Friend WithEvents ComboBoxCrcBit As System.Windows.Forms.ComboBox
    Friend WithEvents LabelStopBit As System.Windows.Forms.Label
    Friend WithEvents ComboBoxStopBit As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents LabelHS As System.Windows.Forms.Label
    Friend WithEvents ComboBoxHs As System.Windows.Forms.ComboBox

End Class
