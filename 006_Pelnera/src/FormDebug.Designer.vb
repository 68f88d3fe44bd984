<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDebug
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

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
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDebug))
        Me.YTableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.YTableLayoutPanel2 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.ComboBoxTransDataFormat = New System.Windows.Forms.ComboBox()
        Me.ComboBoxTransDataMode = New System.Windows.Forms.ComboBox()
        Me.YnButtonClear = New WindowsControlLibrary.MyControls.YNButton()
        Me.YnButtonSend = New WindowsControlLibrary.MyControls.YNButton()
        Me.ComboBoxDataTransType = New System.Windows.Forms.ComboBox()
        Me.YGroupBox2 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RichTextBoxRec = New System.Windows.Forms.RichTextBox()
        Me.YGroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.TextBoxSend = New System.Windows.Forms.TextBox()
        Me.YTableLayoutPanel1.SuspendLayout()
        Me.YTableLayoutPanel2.SuspendLayout()
        Me.YGroupBox2.SuspendLayout()
        Me.YGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'YTableLayoutPanel1
        '
        Me.YTableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.YTableLayoutPanel1.ColumnCount = 2
        Me.YTableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 48.65182!))
        Me.YTableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 51.34818!))
        Me.YTableLayoutPanel1.Controls.Add(Me.YTableLayoutPanel2, 1, 1)
        Me.YTableLayoutPanel1.Controls.Add(Me.YGroupBox2, 0, 0)
        Me.YTableLayoutPanel1.Controls.Add(Me.YGroupBox1, 0, 1)
        Me.YTableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YTableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.YTableLayoutPanel1.Name = "YTableLayoutPanel1"
        Me.YTableLayoutPanel1.RowCount = 2
        Me.YTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 83.01075!))
        Me.YTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.98925!))
        Me.YTableLayoutPanel1.Size = New System.Drawing.Size(1072, 523)
        Me.YTableLayoutPanel1.TabIndex = 1
        '
        'YTableLayoutPanel2
        '
        Me.YTableLayoutPanel2.BackColor = System.Drawing.Color.Transparent
        Me.YTableLayoutPanel2.ColumnCount = 4
        Me.YTableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.YTableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.YTableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.YTableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.YTableLayoutPanel2.Controls.Add(Me.ComboBoxTransDataFormat, 0, 1)
        Me.YTableLayoutPanel2.Controls.Add(Me.ComboBoxTransDataMode, 0, 0)
        Me.YTableLayoutPanel2.Controls.Add(Me.YnButtonClear, 3, 0)
        Me.YTableLayoutPanel2.Controls.Add(Me.YnButtonSend, 2, 0)
        Me.YTableLayoutPanel2.Controls.Add(Me.ComboBoxDataTransType, 1, 0)
        Me.YTableLayoutPanel2.Location = New System.Drawing.Point(524, 437)
        Me.YTableLayoutPanel2.Name = "YTableLayoutPanel2"
        Me.YTableLayoutPanel2.RowCount = 2
        Me.YTableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.YTableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.YTableLayoutPanel2.Size = New System.Drawing.Size(515, 83)
        Me.YTableLayoutPanel2.TabIndex = 2
        '
        'ComboBoxTransDataFormat
        '
        Me.ComboBoxTransDataFormat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBoxTransDataFormat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboBoxTransDataFormat.FormattingEnabled = True
        Me.ComboBoxTransDataFormat.Location = New System.Drawing.Point(3, 44)
        Me.ComboBoxTransDataFormat.Name = "ComboBoxTransDataFormat"
        Me.ComboBoxTransDataFormat.Size = New System.Drawing.Size(122, 20)
        Me.ComboBoxTransDataFormat.TabIndex = 1
        '
        'ComboBoxTransDataMode
        '
        Me.ComboBoxTransDataMode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBoxTransDataMode.FormattingEnabled = True
        Me.ComboBoxTransDataMode.Location = New System.Drawing.Point(3, 3)
        Me.ComboBoxTransDataMode.Name = "ComboBoxTransDataMode"
        Me.ComboBoxTransDataMode.Size = New System.Drawing.Size(122, 20)
        Me.ComboBoxTransDataMode.TabIndex = 0
        '
        'YnButtonClear
        '
        Me.YnButtonClear.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonClear.BackgroundImage = CType(resources.GetObject("YnButtonClear.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonClear.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonClear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YnButtonClear.FlatAppearance.BorderSize = 0
        Me.YnButtonClear.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonClear.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonClear.ForeColor = System.Drawing.Color.Black
        Me.YnButtonClear.Location = New System.Drawing.Point(387, 3)
        Me.YnButtonClear.Name = "YnButtonClear"
        Me.YTableLayoutPanel2.SetRowSpan(Me.YnButtonClear, 2)
        Me.YnButtonClear.Size = New System.Drawing.Size(125, 77)
        Me.YnButtonClear.TabIndex = 3
        Me.YnButtonClear.Text = "清除"
        Me.YnButtonClear.UseVisualStyleBackColor = False
        '
        'YnButtonSend
        '
        Me.YnButtonSend.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonSend.BackgroundImage = CType(resources.GetObject("YnButtonSend.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonSend.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonSend.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YnButtonSend.FlatAppearance.BorderSize = 0
        Me.YnButtonSend.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonSend.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonSend.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonSend.ForeColor = System.Drawing.Color.Black
        Me.YnButtonSend.Location = New System.Drawing.Point(259, 3)
        Me.YnButtonSend.Name = "YnButtonSend"
        Me.YTableLayoutPanel2.SetRowSpan(Me.YnButtonSend, 2)
        Me.YnButtonSend.Size = New System.Drawing.Size(122, 77)
        Me.YnButtonSend.TabIndex = 2
        Me.YnButtonSend.Text = "发送"
        Me.YnButtonSend.UseVisualStyleBackColor = False
        '
        'ComboBoxDataTransType
        '
        Me.ComboBoxDataTransType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBoxDataTransType.FormattingEnabled = True
        Me.ComboBoxDataTransType.Location = New System.Drawing.Point(131, 3)
        Me.ComboBoxDataTransType.Name = "ComboBoxDataTransType"
        Me.ComboBoxDataTransType.Size = New System.Drawing.Size(122, 20)
        Me.ComboBoxDataTransType.TabIndex = 4
        '
        'YGroupBox2
        '
        Me.YGroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.YTableLayoutPanel1.SetColumnSpan(Me.YGroupBox2, 2)
        Me.YGroupBox2.Controls.Add(Me.RichTextBoxRec)
        Me.YGroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox2.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox2.Location = New System.Drawing.Point(0, 3)
        Me.YGroupBox2.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.YGroupBox2.Name = "YGroupBox2"
        Me.YGroupBox2.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.YGroupBox2.Size = New System.Drawing.Size(1072, 431)
        Me.YGroupBox2.TabIndex = 1
        Me.YGroupBox2.TabStop = False
        Me.YGroupBox2.Text = "接收区"
        '
        'RichTextBoxRec
        '
        Me.RichTextBoxRec.BackColor = System.Drawing.SystemColors.InfoText
        Me.RichTextBoxRec.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBoxRec.ForeColor = System.Drawing.Color.Chartreuse
        Me.RichTextBoxRec.Location = New System.Drawing.Point(0, 20)
        Me.RichTextBoxRec.Name = "RichTextBoxRec"
        Me.RichTextBoxRec.Size = New System.Drawing.Size(1072, 408)
        Me.RichTextBoxRec.TabIndex = 0
        Me.RichTextBoxRec.Text = ""
        '
        'YGroupBox1
        '
        Me.YGroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox1.Controls.Add(Me.TextBoxSend)
        Me.YGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox1.ForeColor = System.Drawing.Color.Black
        Me.YGroupBox1.Location = New System.Drawing.Point(0, 437)
        Me.YGroupBox1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.YGroupBox1.Name = "YGroupBox1"
        Me.YGroupBox1.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.YGroupBox1.Size = New System.Drawing.Size(521, 86)
        Me.YGroupBox1.TabIndex = 0
        Me.YGroupBox1.TabStop = False
        Me.YGroupBox1.Text = "发送区"
        '
        'TextBoxSend
        '
        Me.TextBoxSend.BackColor = System.Drawing.SystemColors.InfoText
        Me.TextBoxSend.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxSend.ForeColor = System.Drawing.Color.Chartreuse
        Me.TextBoxSend.Location = New System.Drawing.Point(0, 20)
        Me.TextBoxSend.Multiline = True
        Me.TextBoxSend.Name = "TextBoxSend"
        Me.TextBoxSend.Size = New System.Drawing.Size(521, 63)
        Me.TextBoxSend.TabIndex = 1
        '
        'FormDebug
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1072, 523)
        Me.Controls.Add(Me.YTableLayoutPanel1)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Name = "FormDebug"
        Me.Text = "调试"
        Me.YTableLayoutPanel1.ResumeLayout(False)
        Me.YTableLayoutPanel2.ResumeLayout(False)
        Me.YGroupBox2.ResumeLayout(False)
        Me.YGroupBox1.ResumeLayout(False)
        Me.YGroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RichTextBoxRec As System.Windows.Forms.RichTextBox
    Friend WithEvents TextBoxSend As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxTransDataMode As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxTransDataFormat As System.Windows.Forms.ComboBox
    Friend WithEvents YTableLayoutPanel1 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents YGroupBox1 As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents YGroupBox2 As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents YTableLayoutPanel2 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents YnButtonSend As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YnButtonClear As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ComboBoxDataTransType As System.Windows.Forms.ComboBox

End Class
