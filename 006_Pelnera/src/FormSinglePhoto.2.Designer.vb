Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSinglePhoto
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStripZoomOut = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.放大ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripZoomOut.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.ContextMenuStrip = Me.ContextMenuStripZoomOut
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(632, 448)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ContextMenuStripZoomOut
        '
        Me.ContextMenuStripZoomOut.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.放大ToolStripMenuItem, Me.ToolStripMenuItemZoomIn})
        Me.ContextMenuStripZoomOut.Name = "ContextMenuStripZoomOut"
        Me.ContextMenuStripZoomOut.Size = New System.Drawing.Size(105, 48)
        Me.ContextMenuStripZoomOut.Text = "放大"
        '
        '放大ToolStripMenuItem
        '
        Me.放大ToolStripMenuItem.Name = "放大ToolStripMenuItem"
        Me.放大ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.放大ToolStripMenuItem.Text = "放大"
        '
        'ToolStripMenuItemZoomIn
        '
        Me.ToolStripMenuItemZoomIn.Name = "ToolStripMenuItemZoomIn"
        Me.ToolStripMenuItemZoomIn.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemZoomIn.Text = "缩小"
        '
        'FormSinglePhoto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(632, 448)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSinglePhoto"
        Me.ShowInTaskbar = False
        Me.Text = "FormSinglePhoto"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripZoomOut.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
