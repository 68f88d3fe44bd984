Partial Class FrmSystemConfig
    Inherits WindowsControlLibrary.MyControls.YWinForm

    Friend WithEvents ToolTipSystemConfig As System.Windows.Forms.ToolTip
    Friend WithEvents SystemConfigOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblServerConfigPort As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblServerConfigIp As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents CheckBoxIsVnoAlwaysDisplayed As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAlertCenter As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxAppTitle As System.Windows.Forms.TextBox
    Friend WithEvents LabelAppTitle As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents TextBoxUserName As System.Windows.Forms.TextBox
    Friend WithEvents LabelUserName As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents CheckBoxZeroRefresh As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxOfflinePop As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMsgPop As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAlertPop As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxVehicleTree As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMonitorTool As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxGateWayAlert As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPowerCutAlert As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxOverSpeedAlert As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxEmergentAlert As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxShowDailyReport As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxShowCheckAll As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxOilPercent As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxExitClr As System.Windows.Forms.CheckBox
    Friend WithEvents LabelLoadOnHeader As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelLoadOnFalse As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelLoadOnTrue As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents TextBoxLoadOnFalse As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLoadOnTrue As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLoadOnHeader As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLoadOnStOP As System.Windows.Forms.TextBox
    Friend WithEvents LabelLoadOnStop As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ButtonSaveConfig As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents UserControlSoundPlayerMoving As WindowsControlLibrary.UserControlSoundPlayer
    Friend WithEvents UserControlSoundPlayerOverSpeed As WindowsControlLibrary.UserControlSoundPlayer
    Friend WithEvents UserControlSoundPlayerPowerCut As WindowsControlLibrary.UserControlSoundPlayer
    Friend WithEvents UserControlSoundPlayerEmergency As WindowsControlLibrary.UserControlSoundPlayer
    Friend WithEvents UserControlSoundPlayerOffLine As WindowsControlLibrary.UserControlSoundPlayer
End Class
