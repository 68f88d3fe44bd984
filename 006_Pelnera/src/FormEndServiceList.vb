' Lists vehicles whose service end date is near or already past in a three-column grid.
' BatchEndServeDate builds the columns through GetNewDataCol, filters the hashtable's values,
' fills the rows and returns how many were listed.
Imports WindowsControlLibrary


Public Class FormEndServiceList
    Private Sub FormEndServiceList_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub
    ''' <summary>
    ''' Column order matters, because rows are later added as positional values.
    ''' </summary>
    Public Function GetNewDataCol(ByVal dgvName As String, ByVal dgvHeader As String, dgvWidth As Integer) As DataGridViewColumn
        Dim dataCol As New DataGridViewTextBoxColumn

        dataCol.Width = dgvWidth
        dataCol.Name = dgvName
        dataCol.HeaderText = dgvHeader

        Return dataCol
    End Function
    Public Function BatchEndServeDate(vl As Hashtable) As Integer
        Try
            ' A failure building the columns is only logged, so filling still runs.
            Try
                'YDataGridView1
                With YDataGridView1.Columns
                    .Clear()
                    .Add(GetNewDataCol("vehicleNo", "车牌号", 200))
                    .Add(GetNewDataCol("endServerDate", "到期日期", 200))
                    .Add(GetNewDataCol("endServerDay", "剩余天数", 200))
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormEndServiceList_Load")
            End Try
            Dim i As IEnumerator
            Dim entryMp As DictionaryEntry
            Dim curVehicleInfo As ClassVehicleInfo
            Dim listCB As New List(Of ClassVehicleInfo)
            i = vl.GetEnumerator

            While (i.MoveNext)
                entryMp = CType(i.Current, DictionaryEntry)
                ' Nothing values are skipped, but a value of another type makes the cast throw,
                ' and the outer handler returns 0.
                curVehicleInfo = CType(entryMp.Value, ClassVehicleInfo)
                If curVehicleInfo IsNot Nothing Then
                    ' Keeps dates under ten days ahead or past: ending in 5 days gives -5, which
                    ' is kept; ending in 10 days gives -10, which is dropped.
                    If DateDiff(DateInterval.Day, curVehicleInfo.endSerVerTime, Now) > -10 Then
                        listCB.Add(curVehicleInfo)
                    End If
                End If
            End While

            With YDataGridView1.Rows
                .Clear()
                For Each item As ClassVehicleInfo In listCB
                    ' Now minus the end date is negative before expiry.
                    .Add(item.VehicleNO, item.endSerVerTime, DateDiff(DateInterval.Day, item.endSerVerTime, Now))
                Next
            End With

            Return listCB.Count
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchEndServeDate")
            Return 0
        End Try
    End Function
End Class
