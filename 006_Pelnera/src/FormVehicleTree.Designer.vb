<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVehicleTree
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
        Me.TreeViewVehicle = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'TreeViewVehicle
        '
        Me.TreeViewVehicle.CheckBoxes = True
        Me.TreeViewVehicle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewVehicle.HideSelection = False
        Me.TreeViewVehicle.TabIndex = 0
        Me.TreeViewVehicle.Name = "TreeViewVehicle"
        '
        'FormVehicleTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 500)
        Me.Controls.Add(Me.TreeViewVehicle)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Name = "FormVehicleTree"
        Me.TabText = "车辆列表"
        Me.Text = "车辆列表"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TreeViewVehicle As System.Windows.Forms.TreeView
End Class
