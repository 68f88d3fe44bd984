Partial Class FrmSystemConfig
    Inherits WindowsControlLibrary.MyControls.YWinForm

End Class
