<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormWord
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormWord))
        Me.WebBrowserWord = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'WebBrowserWord
        '
        Me.WebBrowserWord.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowserWord.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowserWord.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.WebBrowserWord.MinimumSize = New System.Drawing.Size(27, 25)
        Me.WebBrowserWord.Name = "WebBrowserWord"
        Me.WebBrowserWord.Size = New System.Drawing.Size(720, 458)
        Me.WebBrowserWord.TabIndex = 0
        '
        'FormWord
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(720, 458)
        Me.Controls.Add(Me.WebBrowserWord)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "FormWord"
        Me.TabText = "软件说明书"
        Me.Text = "软件说明书"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebBrowserWord As System.Windows.Forms.WebBrowser

End Class
