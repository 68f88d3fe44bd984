<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormWeather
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormWeather))
        Me.WebBrowserWeather = New System.Windows.Forms.WebBrowser
        Me.SuspendLayout()
        '
        'WebBrowserWeather
        '
        Me.WebBrowserWeather.AllowNavigation = False
        Me.WebBrowserWeather.AllowWebBrowserDrop = False
        Me.WebBrowserWeather.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowserWeather.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowserWeather.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowserWeather.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowserWeather.Name = "WebBrowserWeather"
        Me.WebBrowserWeather.ScrollBarsEnabled = False
        Me.WebBrowserWeather.Size = New System.Drawing.Size(292, 273)
        Me.WebBrowserWeather.TabIndex = 0
        Me.WebBrowserWeather.WebBrowserShortcutsEnabled = False
        '
        'FormWeather
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Controls.Add(Me.WebBrowserWeather)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Name = "FormWeather"
        Me.TabText = "天气预报"
        Me.Text = "天气预报"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebBrowserWeather As System.Windows.Forms.WebBrowser
End Class
