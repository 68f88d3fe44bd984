<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOilOm
    Inherits WindowsControlLibrary.MyControls.YWinForm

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
        Me.DataGridViewOilOm = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.SuspendLayout()
        '
        'DataGridViewOilOm
        '
        Me.DataGridViewOilOm.AllowUserToAddRows = False
        Me.DataGridViewOilOm.AllowUserToDeleteRows = False
        Me.DataGridViewOilOm.ReadOnly = True
        Me.DataGridViewOilOm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewOilOm.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewOilOm.TabIndex = 0
        Me.DataGridViewOilOm.Name = "DataGridViewOilOm"
        '
        'FormOilOm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(320, 400)
        Me.Controls.Add(Me.DataGridViewOilOm)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Icon = My.Resources.Resources.gpsico
        Me.Name = "FormOilOm"
        Me.Text = "油量标定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewOilOm As WindowsControlLibrary.MyControls.YDataGridView
End Class
