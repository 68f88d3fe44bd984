<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3GView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form3GView))
        Me.WebBrowser3G = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'WebBrowser3G
        '
        Me.WebBrowser3G.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser3G.IsWebBrowserContextMenuEnabled = false
        Me.WebBrowser3G.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser3G.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser3G.Name = "WebBrowser3G"
        Me.WebBrowser3G.Size = New System.Drawing.Size(772, 415)
        Me.WebBrowser3G.TabIndex = 0
        Me.WebBrowser3G.WebBrowserShortcutsEnabled = false
        '
        'Form3GView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(772, 415)
        Me.Controls.Add(Me.WebBrowser3G)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Name = "Form3GView"
        Me.TabText = "实时视频查看"
        Me.Text = "实时视频查看"
        Me.ResumeLayout(false)

End Sub
End Class
