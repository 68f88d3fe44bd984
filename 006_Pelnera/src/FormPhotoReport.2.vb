' Shows a per-vehicle photo count grid. Loading builds a three-column table with one row per
' vehicle from vehiclelist, and refreshing sends a count request for the picker's time range.
' DataBind then writes the returned counts into the rows whose identifier matches. Taking a photo
' hands the selected row's plate number to the main client. Loading must run first, because it
' creates the columns that DataBind and BindVno write to.
Imports System.Windows.Forms
Imports CommonDll.ClassMyLog
Imports WindowsControlLibrary

Public Class FormPhotoReport
    ''' <summary>
    ''' Despite its name this is a DataTable; it is the single table bound to the grid.
    ''' </summary>
    Dim dv As New DataTable

    Private Sub ButtonRefresh_Click(sender As Object, e As EventArgs) Handles ButtonRefresh.Click
        Try
            ' Start and end times go as one comma-joined argument; counts are not filled here but
            ' by DataBind.
            SendMsgToCommReport(EnumCommCmd.ReportPhotoCount, UserControlDateTimePicker1.StartTime & "," & UserControlDateTimePicker1.EndTime)
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ButtonRefresh_Click")
        End Try
    End Sub
    Public Sub DataBind(cprList As List(Of ClassPhotoReport))
        Try

            ' Each report is checked against every row, so a report with no matching identifier
            ' changes nothing and rows without a report keep an empty count.
            For Each cpr As ClassPhotoReport In cprList
                For Each dr As DataRow In dv.Rows
                    If dr("车辆标识") = cpr.Vsn Then
                        dr("数量") = cpr.PhotoCount
                    End If
                Next
            Next
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "DataBind")
        End Try


    End Sub

    Private Sub FormPhotoReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            DataGridViewPhotoReport.Columns.Clear()
            ' Clearing columns and rows lets a repeated load start from an empty table instead of
            ' adding duplicate columns.
            dv.Columns.Clear()
            dv.Rows.Clear()
            dv.Columns.Add("车辆标识")
            dv.Columns.Add("车牌号")
            dv.Columns.Add("数量")
            BindVno()


        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "FormPhotoReport_Load")
        End Try
    End Sub

    Public Sub BindVno()
        Try
            For Each ccvi As ClassVehicleInfo In vehiclelist.Values
                Dim dr As DataRow
                dr = dv.NewRow
                dr("车牌号") = ccvi.VehicleNO
                dr("车辆标识") = ccvi.vehiclesn
                dv.Rows.Add(dr)
            Next
            ' Setting the source to Nothing first makes the grid rebind even though the same table
            ' object is assigned again.
            DataGridViewPhotoReport.DataSource = Nothing
            DataGridViewPhotoReport.DataSource = dv
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "BindVno")
        End Try
    End Sub

    Private Sub ButtonTakePhoto_Click(sender As Object, e As EventArgs) Handles ButtonTakePhoto.Click
        Try
            With DataGridViewPhotoReport
                ' Only the first selected row is used; with no selection nothing is sent.
                If .SelectedRows.Count > 0 Then
                    Dim dr As DataGridViewRow = DataGridViewPhotoReport.SelectedRows(0)
                    _frmGisClientNew.CallSubFunction("ClassMyTabPageTakePhoto", FrmVehicleCtrl.RadioButtonTakePhoto, "ClassMyTabPageCameraCmd", dr.Cells("车牌号").Value)
                End If
            End With
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ButtonTakePhoto_Click")
        End Try

    End Sub

    Private Sub DataGridViewPhotoReport_DataBindingComplete(sender As Object, e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGridViewPhotoReport.DataBindingComplete
        WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewHeader(DataGridViewPhotoReport)
    End Sub
End Class
