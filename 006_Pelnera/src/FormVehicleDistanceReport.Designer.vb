<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVehicleDistanceReport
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
        Me.DataGridViewDistance = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PanelDownLoad = New WindowsControlLibrary.MyControls.YPanel()
        Me.UserControlDateTimePickerReport = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.ButtonDownLoad = New WindowsControlLibrary.MyControls.YNButton()
        Me.PanelDownLoad.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridViewDistance
        '
        Me.DataGridViewDistance.AllowUserToAddRows = False
        Me.DataGridViewDistance.AllowUserToDeleteRows = False
        Me.DataGridViewDistance.ReadOnly = True
        Me.DataGridViewDistance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewDistance.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewDistance.TabIndex = 0
        Me.DataGridViewDistance.Name = "DataGridViewDistance"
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
        'PanelDownLoad
        '
        Me.PanelDownLoad.Controls.Add(Me.ButtonDownLoad)
        Me.PanelDownLoad.Controls.Add(Me.UserControlDateTimePickerReport)
        Me.PanelDownLoad.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelDownLoad.Name = "PanelDownLoad"
        Me.PanelDownLoad.Size = New System.Drawing.Size(800, 32)
        Me.PanelDownLoad.TabIndex = 2
        '
        'UserControlDateTimePickerReport
        '
        Me.UserControlDateTimePickerReport.Location = New System.Drawing.Point(0, 1)
        Me.UserControlDateTimePickerReport.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerReport.Name = "UserControlDateTimePickerReport"
        Me.UserControlDateTimePickerReport.Size = New System.Drawing.Size(458, 32)
        Me.UserControlDateTimePickerReport.TabIndex = 0
        '
        'ButtonDownLoad
        '
        Me.ButtonDownLoad.Location = New System.Drawing.Point(462, 2)
        Me.ButtonDownLoad.Name = "ButtonDownLoad"
        Me.ButtonDownLoad.Size = New System.Drawing.Size(68, 24)
        Me.ButtonDownLoad.TabIndex = 1
        Me.ButtonDownLoad.Text = "下载数据"
        Me.ButtonDownLoad.UseVisualStyleBackColor = False
        '
        'FormVehicleDistanceReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 480)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Controls.Add(Me.DataGridViewDistance)
        Me.Controls.Add(Me.PanelDownLoad)
        Me.Controls.Add(Me.StatusStrip1)
        Me.StatusStrip1.Items.Add(Me.ToolStripStatusLabel1)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Name = "FormVehicleDistanceReport"
        Me.TabText = "车辆里程报表"
        Me.Text = "车辆里程报表"
        Me.PanelDownLoad.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewDistance As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PanelDownLoad As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents UserControlDateTimePickerReport As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents ButtonDownLoad As WindowsControlLibrary.MyControls.YNButton
End Class
