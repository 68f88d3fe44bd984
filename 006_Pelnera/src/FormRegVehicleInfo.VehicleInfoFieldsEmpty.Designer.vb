Partial Class FormRegVehicleInfo
    Inherits WindowsControlLibrary.MyControls.YWinForm


End Class
