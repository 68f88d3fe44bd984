<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPosition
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
        Me.TreeViewVehicleList = New System.Windows.Forms.TreeView()
        Me.PanelButton = New WindowsControlLibrary.MyControls.YPanel()
        Me.ButtonDownLoad = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonCancel = New WindowsControlLibrary.MyControls.YNButton()
        Me.SuspendLayout()
        '
        'TreeViewVehicleList
        '
        Me.TreeViewVehicleList.CheckBoxes = True
        Me.TreeViewVehicleList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewVehicleList.TabIndex = 0
        Me.TreeViewVehicleList.Name = "TreeViewVehicleList"
        '
        'PanelButton
        '
        Me.PanelButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelButton.Size = New System.Drawing.Size(320, 44)
        Me.PanelButton.TabIndex = 1
        Me.PanelButton.Name = "PanelButton"
        '
        'ButtonDownLoad
        '
        Me.ButtonDownLoad.Location = New System.Drawing.Point(60, 7)
        Me.ButtonDownLoad.Size = New System.Drawing.Size(90, 30)
        Me.ButtonDownLoad.TabIndex = 0
        Me.ButtonDownLoad.Text = "下载"
        Me.ButtonDownLoad.Name = "ButtonDownLoad"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(170, 7)
        Me.ButtonCancel.Size = New System.Drawing.Size(90, 30)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "关闭"
        Me.ButtonCancel.Name = "ButtonCancel"
        '
        'FrmPosition
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(320, 480)
        Me.Controls.Add(Me.TreeViewVehicleList)
        Me.Controls.Add(Me.PanelButton)
        Me.PanelButton.Controls.Add(Me.ButtonDownLoad)
        Me.PanelButton.Controls.Add(Me.ButtonCancel)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Icon = My.Resources.Resources.gpsico
        Me.Name = "FrmPosition"
        Me.Text = "车辆选择"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TreeViewVehicleList As System.Windows.Forms.TreeView
    Friend WithEvents PanelButton As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents ButtonDownLoad As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonCancel As WindowsControlLibrary.MyControls.YNButton
End Class
