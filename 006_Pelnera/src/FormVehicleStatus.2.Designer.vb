<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVehicleStatus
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVehicleStatus))
        Me.TreeViewVSList = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'TreeViewVSList
        '
        Me.TreeViewVSList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewVSList.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewVSList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TreeViewVSList.Name = "TreeViewVSList"
        Me.TreeViewVSList.Size = New System.Drawing.Size(583, 454)
        Me.TreeViewVSList.TabIndex = 0
        '
        'FormVehicleStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(583, 454)
        Me.Controls.Add(Me.TreeViewVSList)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "FormVehicleStatus"
        Me.TabText = "车辆状态列表"
        Me.Text = "车辆状态列表"
        Me.ResumeLayout(False)

    End Sub

End Class
