<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormReportTxt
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormReportTxt))
        Me.WebBrowserFile = New System.Windows.Forms.WebBrowser
        Me.ContextMenuStripSave = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripSave.SuspendLayout()
        Me.SuspendLayout()
        '
        'WebBrowserFile
        '
        Me.WebBrowserFile.AllowNavigation = False
        Me.WebBrowserFile.AllowWebBrowserDrop = False
        Me.WebBrowserFile.ContextMenuStrip = Me.ContextMenuStripSave
        Me.WebBrowserFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowserFile.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowserFile.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowserFile.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowserFile.Name = "WebBrowserFile"
        Me.WebBrowserFile.Size = New System.Drawing.Size(292, 273)
        Me.WebBrowserFile.TabIndex = 0
        Me.WebBrowserFile.WebBrowserShortcutsEnabled = False
        '
        'ContextMenuStripSave
        '
        Me.ContextMenuStripSave.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.保存ToolStripMenuItem})
        Me.ContextMenuStripSave.Name = "ContextMenuStripSave"
        Me.ContextMenuStripSave.Size = New System.Drawing.Size(95, 26)
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(94, 22)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        'FormReportTxt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Controls.Add(Me.WebBrowserFile)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Name = "FormReportTxt"
        Me.TabText = "FormReportTxt"
        Me.Text = "FormReportTxt"
        Me.ContextMenuStripSave.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebBrowserFile As System.Windows.Forms.WebBrowser
    Friend WithEvents ContextMenuStripSave As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
