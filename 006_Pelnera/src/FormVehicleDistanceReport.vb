''' <summary>
''' The vehicle mileage report document: 下载数据 asks FrmPosition for the vehicles and sends
''' "cmdvehdisrep" with the period for each; FrmMain.CmdVehicleDistanceReport adds the answers'
''' rows, each a vehicle, its period and its distance.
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

    '下载数据
    Private Sub ButtonDownLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonDownLoad.Click
        Try
            ' Each vehicle's answer adds its row, so the grid is emptied once, here.
            Me.DataGridViewDistance.Rows.Clear()
            FrmPosition.ShowReportDownload(WindowsControlLibrary.EnumCommCmd.cmdvehdisrep, Me.UserControlDateTimePickerReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonDownLoad_Click")
        End Try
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
