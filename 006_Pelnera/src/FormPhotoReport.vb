' Shows a table of photo counts per vehicle. On load, a three-column DataTable gets one row per
' entry in FrmMain.vehiclelist and is bound to the grid. Refresh sends a GET_REPORT command with
' the picker's time range, and DataBind writes each returned PhotoCount into the matching row. The
' photo button passes the selected row's plate to FrmGisClientNew. Errors are logged, not
' rethrown.
Option Strict Off
Public Class FormPhotoReport
    Private Sub ButtonRefresh_Click(sender As Object, e As EventArgs) Handles ButtonRefresh.Click
        Try
            ' The argument is the start and end times joined by a comma.
            SendMsgToCommReport(WindowsControlLibrary.EnumCommCmd.GET_REPORT, CStr(UserControlDateTimePicker1.StartTime) & "," & CStr(UserControlDateTimePicker1.EndTime))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonRefresh_Click")
        End Try
    End Sub

    ''' <summary>
    ''' This DataTable is shared by Load, BindVno and DataBind. DataBind only updates rows that
    ''' BindVno has already added.
    ''' </summary>
    Dim dv As New DataTable
    Public Sub DataBind(cprList As List(Of WindowsControlLibrary.ClassPhotoReport))
        Try
            For Each cpr As WindowsControlLibrary.ClassPhotoReport In cprList
                For Each dr As DataRow In dv.Rows
                    ' The cell is an Object, so this comparison depends on late binding under
                    ' Option Strict Off. Rows with no match keep their count, which is empty after
                    ' BindVno.
                    If dr("车辆标识") = cpr.Vsn Then dr("数量") = cpr.PhotoCount
                Next
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DataBind")
        End Try
    End Sub

    Private Sub FormPhotoReport_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' The grid's columns are cleared so that binding regenerates them from the table.
            DataGridViewPhotoReport.Columns.Clear()
            dv.Columns.Clear()
            dv.Rows.Clear()
            dv.Columns.Add("车辆标识")
            dv.Columns.Add("车牌号")
            dv.Columns.Add("数量")
            BindVno()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormPhotoReport_Load")
        End Try
    End Sub

    Public Sub BindVno()
        Dim dr As DataRow
        Try
            For Each vehi As WindowsControlLibrary.ClassVehicleInfo In FrmMain.vehiclelist.Values
                dr = dv.NewRow
                dr("车牌号") = vehi.VehicleNO
                dr("车辆标识") = vehi.Vsn
                dv.Rows.Add(dr)
            Next
            ' DataSource is reset to Nothing first, so assigning the same table object makes the
            ' grid rebind.
            DataGridViewPhotoReport.DataSource = Nothing
            DataGridViewPhotoReport.DataSource = dv
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BindVno")
        End Try
    End Sub


    Private Sub ButtonTakePhoto_Click(sender As Object, e As EventArgs) Handles ButtonTakePhoto.Click
        Try
            With DataGridViewPhotoReport
                ' If nothing is selected, nothing happens. Only the first selected row is used.
                If .SelectedRows.Count > 0 Then
                    Dim dr As DataGridViewRow = DataGridViewPhotoReport.SelectedRows(0)
                    FrmGisClientNew.CallSubFunction("ClassMyTabPageTakePhoto", FrmVehicleCtrl.RadioButtonTakePhoto, "ClassMyTabPageCameraCmd", CStr(dr.Cells("车牌号").Value))
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonTakePhoto_Click")
        End Try
    End Sub



    Private Sub DataGridViewPhotoReport_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles DataGridViewPhotoReport.DataBindingComplete
        ' This runs after every binding, including each rebind from BindVno.
        WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewHeader(DataGridViewPhotoReport)

    End Sub
End Class
