<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSingleMonitor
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
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSingleMonitor))
        Me.GMapControlMain1 = New GMap.NET.WindowsForms.GMapControl()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GOOGLE中国ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GOOGLE卫星ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GOOGLE混合ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GOOGLE英文ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GMapControlMain1
        '
        Me.GMapControlMain1.CanDragMap = True
        Me.GMapControlMain1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.GMapControlMain1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GMapControlMain1.GrayScaleMode = False
        Me.GMapControlMain1.LevelsKeepInMemmory = 5
        Me.GMapControlMain1.Location = New System.Drawing.Point(0, 0)
        Me.GMapControlMain1.MarkersEnabled = True
        Me.GMapControlMain1.MaxZoom = 17
        Me.GMapControlMain1.MinZoom = 2
        Me.GMapControlMain1.MouseWheelZoomType = GMap.NET.MouseWheelZoomType.MousePositionAndCenter
        Me.GMapControlMain1.Name = "GMapControlMain1"
        Me.GMapControlMain1.PolygonsEnabled = True
        Me.GMapControlMain1.RetryLoadTile = 0
        Me.GMapControlMain1.RoutesEnabled = True
        Me.GMapControlMain1.ShowTileGridLines = False
        Me.GMapControlMain1.Size = New System.Drawing.Size(781, 473)
        Me.GMapControlMain1.TabIndex = 0
        Me.GMapControlMain1.Zoom = 0R
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GOOGLE中国ToolStripMenuItem, Me.GOOGLE卫星ToolStripMenuItem, Me.GOOGLE混合ToolStripMenuItem, Me.GOOGLE英文ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(131, 92)
        '
        'GOOGLE中国ToolStripMenuItem
        '
        Me.GOOGLE中国ToolStripMenuItem.Name = "GOOGLE中国ToolStripMenuItem"
        Me.GOOGLE中国ToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.GOOGLE中国ToolStripMenuItem.Text = "GOOGLE中国"
        '
        'GOOGLE卫星ToolStripMenuItem
        '
        Me.GOOGLE卫星ToolStripMenuItem.Name = "GOOGLE卫星ToolStripMenuItem"
        Me.GOOGLE卫星ToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.GOOGLE卫星ToolStripMenuItem.Text = "GOOGLE卫星"
        '
        'GOOGLE混合ToolStripMenuItem
        '
        Me.GOOGLE混合ToolStripMenuItem.Name = "GOOGLE混合ToolStripMenuItem"
        Me.GOOGLE混合ToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.GOOGLE混合ToolStripMenuItem.Text = "GOOGLE混合"
        '
        'GOOGLE英文ToolStripMenuItem
        '
        Me.GOOGLE英文ToolStripMenuItem.Name = "GOOGLE英文ToolStripMenuItem"
        Me.GOOGLE英文ToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.GOOGLE英文ToolStripMenuItem.Text = "GOOGLE英文"
        '
        'FormSingleMonitor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(781, 473)
        Me.Controls.Add(Me.GMapControlMain1)
        Me.DoubleBuffered = True
        Me.Icon = Global.Pelnera.My.Resources.Resources.gpsico
        Me.Name = "FormSingleMonitor"
        Me.TabText = "单窗口监控"
        Me.Text = "单窗口监控"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GMapControlMain1 As GMap.NET.WindowsForms.GMapControl
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents GOOGLE中国ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GOOGLE卫星ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GOOGLE混合ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GOOGLE英文ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
