Namespace WuYe
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class WinFormDlgAddXiaoKouDan
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtXiaohukou = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtMenpaihao = New System.Windows.Forms.TextBox()
        Me.txtFangling = New System.Windows.Forms.TextBox()
        Me.txtDongzuo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lstFangSan = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtFangHu = New System.Windows.Forms.TextBox()
        Me.lblSum = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.lblSum)
        Me.GroupBox1.Controls.Add(Me.txtFangHu)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.lstFangSan)
        Me.GroupBox1.Controls.Add(Me.BtnOk)
        Me.GroupBox1.Controls.Add(Me.btnCancel)
        Me.GroupBox1.Controls.Add(Me.txtXiaohukou)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtMenpaihao)
        Me.GroupBox1.Controls.Add(Me.txtFangling)
        Me.GroupBox1.Controls.Add(Me.txtDongzuo)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(2, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(291, 272)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'BtnOk
        '
        Me.BtnOk.BackColor = System.Drawing.SystemColors.Control
        Me.BtnOk.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.BtnOk.Location = New System.Drawing.Point(102, 230)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(66, 31)
        Me.BtnOk.TabIndex = 4
        Me.BtnOk.Text = "确定"
        Me.BtnOk.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(199, 230)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(66, 31)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'txtXiaohukou
        '
        Me.txtXiaohukou.BackColor = System.Drawing.SystemColors.Control
        Me.txtXiaohukou.Location = New System.Drawing.Point(113, 26)
        Me.txtXiaohukou.Multiline = True
        Me.txtXiaohukou.Name = "txtXiaohukou"
        Me.txtXiaohukou.Size = New System.Drawing.Size(147, 25)
        Me.txtXiaohukou.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Font = New System.Drawing.Font("Microsoft YaHei UI", 8.0!)
        Me.Label3.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label3.Location = New System.Drawing.Point(6, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 30)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "*消火栓编号"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtMenpaihao
        '
        Me.txtMenpaihao.BackColor = System.Drawing.SystemColors.Control
        Me.txtMenpaihao.Location = New System.Drawing.Point(113, 57)
        Me.txtMenpaihao.Multiline = True
        Me.txtMenpaihao.Name = "txtMenpaihao"
        Me.txtMenpaihao.Size = New System.Drawing.Size(147, 25)
        Me.txtMenpaihao.TabIndex = 7
        '
        'txtFangling
        '
        Me.txtFangling.BackColor = System.Drawing.SystemColors.Control
        Me.txtFangling.Location = New System.Drawing.Point(113, 88)
        Me.txtFangling.Multiline = True
        Me.txtFangling.Name = "txtFangling"
        Me.txtFangling.Size = New System.Drawing.Size(147, 25)
        Me.txtFangling.TabIndex = 9
        '
        'txtDongzuo
        '
        Me.txtDongzuo.BackColor = System.Drawing.SystemColors.Control
        Me.txtDongzuo.Location = New System.Drawing.Point(113, 119)
        Me.txtDongzuo.Multiline = True
        Me.txtDongzuo.Name = "txtDongzuo"
        Me.txtDongzuo.Size = New System.Drawing.Size(147, 25)
        Me.txtDongzuo.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Font = New System.Drawing.Font("Microsoft YaHei UI", 8.0!)
        Me.Label2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label2.Location = New System.Drawing.Point(6, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 30)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "*门牌号"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("Microsoft YaHei UI", 8.0!)
        Me.Label1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label1.Location = New System.Drawing.Point(5, 89)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 30)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "   方位"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Font = New System.Drawing.Font("Microsoft YaHei UI", 8.0!)
        Me.Label4.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label4.Location = New System.Drawing.Point(5, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(105, 30)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "  动作"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lstFangSan
        '
        Me.lstFangSan.BackColor = System.Drawing.SystemColors.Control
        Me.lstFangSan.CheckBoxes = True
        Me.lstFangSan.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5})
        Me.lstFangSan.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lstFangSan.GridLines = True
        Me.lstFangSan.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstFangSan.HideSelection = False
        Me.lstFangSan.Location = New System.Drawing.Point(5, 168)
        Me.lstFangSan.Name = "lstFangSan"
        Me.lstFangSan.Size = New System.Drawing.Size(255, 56)
        Me.lstFangSan.TabIndex = 1
        Me.lstFangSan.UseCompatibleStateImageBehavior = False
        Me.lstFangSan.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "ID"
        Me.ColumnHeader4.Width = 50
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "名称"
        Me.ColumnHeader5.Width = 180
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Font = New System.Drawing.Font("Microsoft YaHei UI", 8.0!)
        Me.Label5.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label5.Location = New System.Drawing.Point(5, 151)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(105, 16)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "所属房屋"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtFangHu
        '
        Me.txtFangHu.BackColor = System.Drawing.SystemColors.Control
        Me.txtFangHu.Location = New System.Drawing.Point(112, 176)
        Me.txtFangHu.Multiline = True
        Me.txtFangHu.Name = "txtFangHu"
        Me.txtFangHu.Size = New System.Drawing.Size(148, 25)
        Me.txtFangHu.TabIndex = 9
        Me.txtFangHu.Visible = False
        '
        'lblSum
        '
        Me.lblSum.BackColor = System.Drawing.SystemColors.Control
        Me.lblSum.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblSum.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblSum.Location = New System.Drawing.Point(3, 230)
        Me.lblSum.Name = "lblSum"
        Me.lblSum.Size = New System.Drawing.Size(94, 32)
        Me.lblSum.TabIndex = 4
        '
        'WinFormDlgAddXiaoKouDan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 272)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "WinFormDlgAddXiaoKouDan"
        Me.Text = "新增消火栓"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents txtXiaohukou As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents btnCancel As Button
    Friend WithEvents BtnOk As Button
    Friend WithEvents txtMenpaihao As TextBox
    Friend WithEvents txtFangling As TextBox
    Friend WithEvents txtDongzuo As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents lstFangSan As ListView
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents ColumnHeader5 As ColumnHeader
    Friend WithEvents Label5 As Label
    Friend WithEvents txtFangHu As TextBox
    Friend WithEvents lblSum As Label
End Class
End Namespace
