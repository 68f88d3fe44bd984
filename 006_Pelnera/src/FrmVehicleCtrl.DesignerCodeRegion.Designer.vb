Imports WindowsControlLibrary

Partial Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

#Region "Windows 窗体设计器生成的代码"

#End Region

End Class
