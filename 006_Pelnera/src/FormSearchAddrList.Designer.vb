<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSearchAddrList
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
        Me.ComboBoxList = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'ComboBoxList
        '
        Me.ComboBoxList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBoxList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.ComboBoxList.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboBoxList.FormattingEnabled = True
        Me.ComboBoxList.Location = New System.Drawing.Point(0, 0)
        Me.ComboBoxList.Name = "ComboBoxList"
        Me.ComboBoxList.Size = New System.Drawing.Size(350, 334)
        Me.ComboBoxList.TabIndex = 0
        '
        'FormSearchAddrList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(350, 334)
        Me.Controls.Add(Me.ComboBoxList)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Name = "FormSearchAddrList"
        Me.TabText = "查找"
        Me.Text = "查找"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ComboBoxList As System.Windows.Forms.ComboBox
End Class
