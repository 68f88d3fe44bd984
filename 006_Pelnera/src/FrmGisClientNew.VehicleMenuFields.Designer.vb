Partial Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    Friend WithEvents ToolStripMenuItemLastPosition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBoxCheckAll As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripMenuItemTrAckTotal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemTrAckDo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemTrAckCancel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAlert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemCancelAlert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemOverSpeed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemCutOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemNotCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemListenQuery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemListenStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemSetInterval As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemTakePhoto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButtonMessage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ButtonMsgDownload As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonAlertMsgDownload As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonOprLogDownLoad As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ToolStripMenuItemPassHere As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelViewSelect As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3GMonitor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存信息ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemExportMonitorInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GMapMain As GMap.NET.WindowsForms.GMapControl
    Friend WithEvents 单窗口监控ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NotifyIconGis As System.Windows.Forms.NotifyIcon
    Friend WithEvents UserControlDateTimePickerMsg As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents UserControlDateTimePickerAlertMsg As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents UserControlDateTimePickerCmdOpr As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents DataGridViewCheckBoxColumn1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
