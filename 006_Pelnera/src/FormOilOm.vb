''' <summary>
''' The oil calibration table of a vehicle ("cmdoilom" list reply): each row an ad value and the
''' oil amount it stands for, filled by FrmMain.DoRecStr.
''' </summary>
Public Class FormOilOm

    Public Sub New()
        InitializeComponent()
        Me.DataGridViewOilOm.Columns.Add("ColumnAd", "AD值")
        Me.DataGridViewOilOm.Columns.Add("ColumnOil", "油量")
    End Sub
End Class
