Partial Public Class FrmRegVehicle
    Inherits WindowsControlLibrary.MyControls.YWinForm

    ''''存放载入框架时所读取的车辆数据之数据表，以供快速查询与新增车辆及修改车辆资料时使用
    Private srcDataTable As DataTable

End Class
