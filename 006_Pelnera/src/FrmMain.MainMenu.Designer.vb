Partial Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    Friend WithEvents MyMenuStripMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuMainSystemManager As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMainTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMainWindowList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 登陆ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMainSystemManagerExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerClose As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItemOnlineUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 更新日志ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDistanceReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemCommonCmd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 点名ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 参数查询ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 参数设置ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 产品说明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 设置时间间隔ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 设置超速报警ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 取消报警ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 断油断电ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 修改车台IDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 修改车台IPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 发送信息ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 停车报警ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 摄像头命令ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemChangePwd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 查看图像ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TakePhotoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 读取图片ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemMoreCmd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 打开窗口ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemTrAck As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1VehicleList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemSearch As System.Windows.Forms.ToolStripMenuItem
End Class
