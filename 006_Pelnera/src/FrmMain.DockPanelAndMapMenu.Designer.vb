Partial Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

#Region " Windows Form Designer generated code "

    Friend WithEvents ToolStripMenuItemMonitor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemCenterInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemRegVehicle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemGroupManager As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DockPanelMain As WeifenLuo.WinFormsUI.Docking.DockPanel

    Friend WithEvents TimerGetAdv As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItemMap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 放大ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 缩小ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 平移ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 箭头ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 增加线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 增加点ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 测距ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 加文字ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 显示全图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导出地图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 打印地图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 区域查车ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 保存视图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 删除视图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemGisMonitor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 更换皮肤ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 扩展统计ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ToolStripMenuItemModiUserName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerSendCmdSyn As System.Windows.Forms.Timer
    Friend WithEvents 扩展统计ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 点管理ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 线管理ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 区域管理ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemUserManager As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 点报警ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 线报警ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
#End Region

End Class
