<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSearchList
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
        Me.DataGridViewSearch = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.TextBoxSearch = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'DataGridViewSearch
        '
        Me.DataGridViewSearch.AllowUserToAddRows = False
        Me.DataGridViewSearch.AllowUserToDeleteRows = False
        Me.DataGridViewSearch.ReadOnly = True
        Me.DataGridViewSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewSearch.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewSearch.TabIndex = 0
        Me.DataGridViewSearch.Name = "DataGridViewSearch"
        '
        'TextBoxSearch
        '
        Me.TextBoxSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBoxSearch.TabIndex = 1
        Me.TextBoxSearch.Name = "TextBoxSearch"
        '
        'FrmSearchList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 500)
        Me.Controls.Add(Me.DataGridViewSearch)
        Me.Controls.Add(Me.TextBoxSearch)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Name = "FrmSearchList"
        Me.TabText = "车辆查找"
        Me.Text = "车辆查找"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewSearch As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents TextBoxSearch As System.Windows.Forms.TextBox
End Class
