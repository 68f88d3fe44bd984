''' <summary>
''' The vehicle mileage report document: the rows of a "cmdvehdisrep" download, each a vehicle,
''' its period and its distance, handed over by FrmMain.CmdVehicleDistanceReport.
''' </summary>
Public Class FormVehicleDistanceReport
    Private Delegate Sub DelegateAddRow(ByVal row() As String)
    Private Delegate Sub DelegateDisplayStatus(ByVal s As String)

    Private Sub FormVehicleDistanceReport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        InitColumns()
    End Sub

    Private Sub InitColumns()
        With Me.DataGridViewDistance.Columns
            If .Count = 0 Then
                .Add("ColumnVno", "车牌号")
                .Add("ColumnStartTime", "开始时间")
                .Add("ColumnEndTime", "结束时间")
                .Add("ColumnDistance", "里程(公里)")
            End If
        End With
    End Sub

    Public Sub ClearRows()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(AddressOf ClearRows))
            Exit Sub
        End If
        Me.DataGridViewDistance.Rows.Clear()
    End Sub

    Public Sub AddRow(ByVal row() As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateAddRow(AddressOf AddRow), New Object() {row})
            Exit Sub
        End If
        InitColumns()
        Me.DataGridViewDistance.Rows.Add(row)
    End Sub

    Public Sub DisplayStatus(ByVal s As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateDisplayStatus(AddressOf DisplayStatus), New Object() {s})
            Exit Sub
        End If
        Me.ToolStripStatusLabel1.Text = s
    End Sub
End Class
