<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUpdateLog
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBoxUpdateLog = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'TextBoxUpdateLog
        '
        Me.TextBoxUpdateLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxUpdateLog.Multiline = True
        Me.TextBoxUpdateLog.ReadOnly = True
        Me.TextBoxUpdateLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxUpdateLog.TabIndex = 0
        Me.TextBoxUpdateLog.Name = "TextBoxUpdateLog"
        '
        'FrmUpdateLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.TextBoxUpdateLog)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Name = "FrmUpdateLog"
        Me.TabText = "更新日志"
        Me.Text = "更新日志"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBoxUpdateLog As System.Windows.Forms.TextBox
End Class
