<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormUserManager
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
        Me.components = New System.ComponentModel.Container()
        Me.DataGridViewUser = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.TimerProcess = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SuspendLayout()
        '
        'DataGridViewUser
        '
        Me.DataGridViewUser.AllowUserToAddRows = False
        Me.DataGridViewUser.AllowUserToDeleteRows = False
        Me.DataGridViewUser.ReadOnly = True
        Me.DataGridViewUser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewUser.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewUser.TabIndex = 0
        Me.DataGridViewUser.Name = "DataGridViewUser"
        '
        'TimerProcess
        '
        Me.TimerProcess.Interval = 1000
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
        'FormUserManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 420)
        Me.Controls.Add(Me.DataGridViewUser)
        Me.Controls.Add(Me.StatusStrip1)
        Me.StatusStrip1.Items.Add(Me.ToolStripStatusLabel1)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Name = "FormUserManager"
        Me.Text = "用户管理"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewUser As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents TimerProcess As System.Windows.Forms.Timer
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
End Class
