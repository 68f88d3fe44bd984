<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVehicleStatus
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVehicleStatus))
        Me.TreeViewVSList = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'TreeViewVSList
        '
        Me.TreeViewVSList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewVSList.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewVSList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TreeViewVSList.Name = "TreeViewVSList"
        Me.TreeViewVSList.Size = New System.Drawing.Size(583, 454)
        Me.TreeViewVSList.TabIndex = 0
        '
        'FormVehicleStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(583, 454)
        Me.Controls.Add(Me.TreeViewVSList)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "FormVehicleStatus"
        Me.TabText = "车辆状态列表"
        Me.Text = "车辆状态列表"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeViewVSList As System.Windows.Forms.TreeView
End Class
