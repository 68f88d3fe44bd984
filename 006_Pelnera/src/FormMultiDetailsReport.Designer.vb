<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMultiDetailsReport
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
        Me.DataGridViewDetails = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SuspendLayout()
        '
        'DataGridViewDetails
        '
        Me.DataGridViewDetails.AllowUserToAddRows = False
        Me.DataGridViewDetails.AllowUserToDeleteRows = False
        Me.DataGridViewDetails.ReadOnly = True
        Me.DataGridViewDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewDetails.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewDetails.TabIndex = 0
        Me.DataGridViewDetails.Name = "DataGridViewDetails"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Text = ""
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        '
        'FormMultiDetailsReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 480)
        Me.Controls.Add(Me.DataGridViewDetails)
        Me.Controls.Add(Me.StatusStrip1)
        Me.StatusStrip1.Items.Add(Me.ToolStripStatusLabel1)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Name = "FormMultiDetailsReport"
        Me.TabText = "详细信息报表"
        Me.Text = "详细信息报表"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewDetails As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
End Class
