<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlmanulInputPointDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlmanulInputPointDialog))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.LabelPtName = New System.Windows.Forms.Label()
        Me.TextBoxPtName = New System.Windows.Forms.TextBox()
        Me.LabelLng = New System.Windows.Forms.Label()
        Me.TextBoxLng = New System.Windows.Forms.TextBox()
        Me.LabelLat = New System.Windows.Forms.Label()
        Me.TextBoxLat = New System.Windows.Forms.TextBox()
        Me.YGroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.YGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(32, 156)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(193, 43)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(4, 8)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(88, 26)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(100, 8)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(89, 26)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'LabelPtName
        '
        Me.LabelPtName.AutoSize = True
        Me.LabelPtName.Location = New System.Drawing.Point(4, 18)
        Me.LabelPtName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelPtName.Name = "LabelPtName"
        Me.LabelPtName.Size = New System.Drawing.Size(52, 15)
        Me.LabelPtName.TabIndex = 1
        Me.LabelPtName.Text = "名称："
        '
        'TextBoxPtName
        '
        Me.TextBoxPtName.Location = New System.Drawing.Point(84, 18)
        Me.TextBoxPtName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxPtName.Name = "TextBoxPtName"
        Me.TextBoxPtName.Size = New System.Drawing.Size(132, 25)
        Me.TextBoxPtName.TabIndex = 2
        '
        'LabelLng
        '
        Me.LabelLng.AutoSize = True
        Me.LabelLng.Location = New System.Drawing.Point(4, 62)
        Me.LabelLng.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelLng.Name = "LabelLng"
        Me.LabelLng.Size = New System.Drawing.Size(52, 15)
        Me.LabelLng.TabIndex = 3
        Me.LabelLng.Text = "经度："
        '
        'TextBoxLng
        '
        Me.TextBoxLng.Location = New System.Drawing.Point(84, 62)
        Me.TextBoxLng.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxLng.Name = "TextBoxLng"
        Me.TextBoxLng.Size = New System.Drawing.Size(132, 25)
        Me.TextBoxLng.TabIndex = 4
        '
        'LabelLat
        '
        Me.LabelLat.AutoSize = True
        Me.LabelLat.Location = New System.Drawing.Point(4, 106)
        Me.LabelLat.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelLat.Name = "LabelLat"
        Me.LabelLat.Size = New System.Drawing.Size(52, 15)
        Me.LabelLat.TabIndex = 5
        Me.LabelLat.Text = "纬度："
        '
        'TextBoxLat
        '
        Me.TextBoxLat.Location = New System.Drawing.Point(84, 106)
        Me.TextBoxLat.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxLat.Name = "TextBoxLat"
        Me.TextBoxLat.Size = New System.Drawing.Size(132, 25)
        Me.TextBoxLat.TabIndex = 6
        '
        'YGroupBox1
        '
        Me.YGroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.YGroupBox1.BackgroundImage = CType(resources.GetObject("YGroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.YGroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YGroupBox1.Controls.Add(Me.LabelPtName)
        Me.YGroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.YGroupBox1.Controls.Add(Me.TextBoxLat)
        Me.YGroupBox1.Controls.Add(Me.TextBoxPtName)
        Me.YGroupBox1.Controls.Add(Me.LabelLat)
        Me.YGroupBox1.Controls.Add(Me.LabelLng)
        Me.YGroupBox1.Controls.Add(Me.TextBoxLng)
        Me.YGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.YGroupBox1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.YGroupBox1.Name = "YGroupBox1"
        Me.YGroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.YGroupBox1.Size = New System.Drawing.Size(225, 203)
        Me.YGroupBox1.TabIndex = 7
        Me.YGroupBox1.TabStop = False
        '
        'UserControlmanulInputPointDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.YGroupBox1)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "UserControlmanulInputPointDialog"
        Me.Size = New System.Drawing.Size(225, 203)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.YGroupBox1.ResumeLayout(False)
        Me.YGroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents LabelPtName As Label
    Friend WithEvents TextBoxPtName As TextBox
    Friend WithEvents LabelLng As Label
    Friend WithEvents TextBoxLng As TextBox
    Friend WithEvents LabelLat As Label
    Friend WithEvents TextBoxLat As TextBox
    Friend WithEvents YGroupBox1 As MyControls.YGroupBox
End Class
